Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Net

''' <summary>
''' Small class to handle a network connection via proxy (credentials optional!)
''' </summary>
Public Class ProxyServerSettings

    Public ProxyRequired As Boolean = False
    Public ProxyServer As String = ""
    Public ProxyPort As Integer = 3128
    Public ProxyUsername As String = ""
    Public ProxyPassword As String = ""
    Public ProxyDomain As String = ""

    Private PTIPBAv2Root As String
    Private PTIPBAv2RegKey As RegistryKey

    ''' <summary>
    ''' The same entropy bytes must be passed to Protect and Unprotect. Changing them makes every
    ''' stored ProxyPassword impossible to decrypt.
    ''' </summary>
    Private Shared s_additionalEntropy As Byte() = System.Text.Encoding.ASCII.GetBytes("ENTROPY_PLACEHOLDER")


    ''' <summary>
    ''' Opens the per-user key under HKEY_CURRENT_USER for writing, and creates it if absent. The
    ''' fields then reflect what is stored. An empty RegKey or any registry failure throws.
    ''' </summary>
    Public Sub New(ByVal RegKey As String)

        If RegKey <> "" Then
            PTIPBAv2Root = RegKey
            Try

                PTIPBAv2RegKey = Registry.CurrentUser.OpenSubKey(PTIPBAv2Root, True) 'open the key to PTIPBAv2 subkey for the current user

                If PTIPBAv2RegKey Is Nothing Then
                    PTIPBAv2RegKey = Registry.CurrentUser.CreateSubKey(PTIPBAv2Root)
                End If

                If PTIPBAv2RegKey.GetValue("ProxyRequired", Nothing) <> Nothing Then
                    ' SetValue stores a Boolean as the string "True" or "False". VB converts that
                    ' string back to Boolean here.
                    ProxyRequired = PTIPBAv2RegKey.GetValue("ProxyRequired")
                    If ProxyRequired = True Then
                        If PTIPBAv2RegKey.GetValue("ProxyUsername", Nothing) <> Nothing Then
                            ProxyUsername = PTIPBAv2RegKey.GetValue("ProxyUsername")
                        End If
                        If PTIPBAv2RegKey.GetValue("ProxyPassword", Nothing) <> Nothing Then
                            ' The stored value is Base64 of DPAPI output. It only decrypts for the
                            ' same Windows user that saved it.
                            ProxyPassword = DecryptString(PTIPBAv2RegKey.GetValue("ProxyPassword"))
                        End If
                        If PTIPBAv2RegKey.GetValue("ProxyServer", Nothing) <> Nothing Then
                            ProxyServer = PTIPBAv2RegKey.GetValue("ProxyServer")
                        End If
                        If PTIPBAv2RegKey.GetValue("ProxyPort", Nothing) <> Nothing Then
                            ProxyPort = PTIPBAv2RegKey.GetValue("ProxyPort")
                        End If
                        If PTIPBAv2RegKey.GetValue("ProxyDomain", Nothing) <> Nothing Then
                            ProxyDomain = PTIPBAv2RegKey.GetValue("ProxyDomain")
                        End If
                    Else
                        'as it's false, delete all values and let defaults in place
                        ProxyRequired = False
                        ProxyUsername = Nothing
                        ProxyPassword = Nothing
                        ProxyServer = Nothing
                        ' Assigning Nothing to an Integer sets it to 0, not to the 3128 default.
                        ' wp() rejects a port of 0.
                        ProxyPort = Nothing
                        ProxyDomain = Nothing
                    End If

                Else
                    ' With no stored ProxyRequired value, all fields are cleared the same way as
                    ' when the proxy is off.
                    ProxyRequired = False
                    ProxyUsername = Nothing
                    ProxyPassword = Nothing
                    ProxyServer = Nothing
                    ProxyPort = Nothing
                    ProxyDomain = Nothing
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        Else
            Throw New Exception("RegKey must be set")
        End If
    End Sub

    ''' <summary>
    ''' This only updates the fields. Nothing reaches the registry until SaveProxySettingsToRegistry
    ''' is called.
    ''' </summary>
    Public Sub SetProxySettings(ByVal _ProxyRequired As Boolean, ByVal _ProxyUsername As String, ByVal _ProxyPassword As String, _
                        ByVal _ProxyServer As String, ByVal _ProxyPort As Integer, Optional ByVal _ProxyDomain As String = "")
        ProxyRequired = _ProxyRequired
        ProxyUsername = _ProxyUsername
        ProxyPassword = _ProxyPassword
        ProxyServer = _ProxyServer
        ProxyPort = _ProxyPort
        ProxyDomain = _ProxyDomain
    End Sub

    ''' <summary>
    ''' Every path returns True or throws, so False is never returned.
    ''' </summary>
    Public Function SaveProxySettingsToRegistry() As Boolean
        Dim ReturnValue = False

        ' ProxyRequired is written before the server check. The exception on an empty server
        ' leaves this value stored.
        PTIPBAv2RegKey.SetValue("ProxyRequired", ProxyRequired)
        If ProxyRequired = True Then
            'make sure a Proxy Server has been specified
            If ProxyServer <> "" Then
                PTIPBAv2RegKey.SetValue("ProxyServer", ProxyServer)
            Else
                Throw New Exception("ProxyServer can not be empty")
            End If

            'save the port whether specified or not
            PTIPBAv2RegKey.SetValue("ProxyPort", ProxyPort)

            'if a username has been specified, set it
            If ProxyUsername <> "" Then
                PTIPBAv2RegKey.SetValue("ProxyUsername", ProxyUsername)
            Else
                'if not specified, delete if already exists
                If PTIPBAv2RegKey.GetValue("ProxyUsername", Nothing) <> Nothing Then
                    PTIPBAv2RegKey.DeleteValue("ProxyUsername")
                End If
            End If
            'if a password has been specified, set it
            If ProxyPassword <> "" Then
                ' The plaintext is never written. Only the Base64 of the user-scoped ciphertext is
                ' stored.
                PTIPBAv2RegKey.SetValue("ProxyPassword", EncryptString(ProxyPassword))
            Else
                'if not specified, delete if already exists
                If PTIPBAv2RegKey.GetValue("ProxyPassword", Nothing) <> Nothing Then
                    PTIPBAv2RegKey.DeleteValue("ProxyPassword")
                End If
            End If

            'if a domain has been specified, set it
            If ProxyDomain <> "" Then
                PTIPBAv2RegKey.SetValue("ProxyDomain", ProxyDomain)
            Else
                'if not specified, delete if already exists
                If PTIPBAv2RegKey.GetValue("ProxyDomain", Nothing) <> Nothing Then
                    PTIPBAv2RegKey.DeleteValue("ProxyDomain")
                End If
            End If
            ReturnValue = True
        Else
            'whether or not a proxy is NOT required, if there is already values set in the registry ensure all of them are deleted
            If PTIPBAv2RegKey.GetValue("ProxyServer", Nothing) <> Nothing Then
                PTIPBAv2RegKey.DeleteValue("ProxyServer")
            End If

            If PTIPBAv2RegKey.GetValue("ProxyUsername", Nothing) <> Nothing Then
                PTIPBAv2RegKey.DeleteValue("ProxyUsername")
            End If

            If PTIPBAv2RegKey.GetValue("ProxyPassword", Nothing) <> Nothing Then
                PTIPBAv2RegKey.DeleteValue("ProxyPassword")
            End If

            If PTIPBAv2RegKey.GetValue("ProxyDomain", Nothing) <> Nothing Then
                PTIPBAv2RegKey.DeleteValue("ProxyDomain")
            End If

            If PTIPBAv2RegKey.GetValue("ProxyPort", Nothing) <> Nothing Then
                PTIPBAv2RegKey.DeleteValue("ProxyPort")
            End If
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    Private Function EncryptString(ByVal plaintext As String) As String
        ' UTF-16 is used here and in DecryptString. Both sides must use the same encoding or the
        ' decrypted text is garbled.
        Dim DataToEncrypt As Byte() = System.Text.Encoding.Unicode.GetBytes(plaintext)
        Return Convert.ToBase64String(Protect(DataToEncrypt))
    End Function

    Private Function DecryptString(ByVal encryptedtext As String) As String
        Dim DataToDecrypt As Byte() = Convert.FromBase64String(encryptedtext)
        Return System.Text.Encoding.Unicode.GetString(Unprotect(DataToDecrypt))
    End Function

    Private Function Protect(ByVal data As Byte()) As Byte()
        Try
            ' Encrypt the data using DataProtectionScope.CurrentUser. The result can 
            ' be decrypted only by the same current user. 
            Return ProtectedData.Protect(data, s_additionalEntropy, DataProtectionScope.CurrentUser)
        Catch e As CryptographicException
            Console.WriteLine("Data was not encrypted. An error occurred.")
            Console.WriteLine(e.ToString())
            Return Nothing
        End Try
    End Function

    Private Function Unprotect(ByVal data As Byte()) As Byte()
        Try
            '  Decrypt the data using DataProtectionScope.CurrentUser. 
            Return ProtectedData.Unprotect(data, s_additionalEntropy, DataProtectionScope.CurrentUser)
        Catch e As CryptographicException
            Console.WriteLine("Data was not decrypted. An error occurred.")
            Console.WriteLine(e.ToString())
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Assigning to wp sets the function's return value, which is then returned explicitly.
    ''' </summary>
    Public Function wp() As WebProxy
        If ProxyServer = "" Then
            Throw New Exception("If you wish to use a proxy server you must provide its hostname or IP address")
        End If
        ' Nothing compares equal to 0 for an Integer, so this rejects port 0.
        If ProxyPort = Nothing Then
            Throw New Exception("If you wish to use a proxy server you must provide the port to connect to (commonly to 3128)")
        End If
        Try
            wp = New WebProxy(ProxyServer, ProxyPort)

            'if we have a Proxy Username, Password, and Domain specified then they are most likely needed as a NetworkCredential
            If ProxyUsername <> "" And ProxyPassword <> "" And ProxyDomain <> "" Then
                wp.Credentials = New NetworkCredential(ProxyUsername, ProxyPassword, ProxyDomain)
                'if simplier username and password has been provided
            ElseIf ProxyUsername <> "" And ProxyPassword <> "" And ProxyDomain = "" Then
                wp.Credentials = New NetworkCredential(ProxyUsername, ProxyPassword)
            End If
            Return wp
        Catch ex As Exception
            Throw New Exception("Error creating WebProxy object. " & vbCrLf & vbCrLf & ex.Message)
        End Try
    End Function

End Class
