Imports Microsoft.Win32
Imports System.Security.Principal

Module URIRegistryFunctions

    Function norleviochoose_command() As String
        ' The companion executables must sit beside this one. If this file is not named exactly
        ' PellaVel.exe, Replace finds nothing and the path of this executable is returned
        ' unchanged.
        Return System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("PellaVel.exe", "NorsaLor.exe")
    End Function

    Function norlevionochoose_command() As String
        Return System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("PellaVel.exe", "EllaFen.exe")
    End Function

    Function norleviosetup_command() As String
        ' The norleviosetup link relaunches this utility itself.
        Return System.Reflection.Assembly.GetExecutingAssembly.Location
    End Function

    Sub RegisterURIScheme()
        Dim currentWindowsId As WindowsIdentity
        Dim currentWindowsPrincipal As WindowsPrincipal
        Dim isElevated As Boolean

        currentWindowsId = WindowsIdentity.GetCurrent
        currentWindowsPrincipal = New WindowsPrincipal(currentWindowsId)

        ' Under UAC this is true only for an elevated process, not merely for a member of
        ' Administrators.
        isElevated = currentWindowsPrincipal.IsInRole(WindowsBuiltInRole.Administrator)

        If isElevated Then
            'we have the appropriate elevated permissions. Let's try to write to the registry
            Try
                'do registry including entry for the CURRENTLY RUNNING application
                Registry.ClassesRoot.CreateSubKey("norleviochoose").SetValue("", "URL: norleviochoose")
                ' The empty "URL Protocol" value is what makes Windows treat the key as a link
                ' protocol a browser can launch.
                Registry.ClassesRoot.CreateSubKey("norleviochoose").SetValue("URL Protocol", "")
                ' ",0" selects the first icon resource in the executable.
                Registry.ClassesRoot.CreateSubKey("norleviochoose").CreateSubKey("Defaulticon").SetValue("", norleviochoose_command() & ",0")
                ' CreateSubKey opens an existing key, so re-registering overwrites the old command
                ' with the current path. "%1" receives the full link; the quotes keep a path or link
                ' with spaces as one argument each.
                Registry.ClassesRoot.CreateSubKey("norleviochoose").CreateSubKey("shell").CreateSubKey("open").CreateSubKey("command").SetValue("", """" & norleviochoose_command() & """ ""%1""")

                Registry.ClassesRoot.CreateSubKey("norlevionochoose").SetValue("", "URL: norlevionochoose")
                Registry.ClassesRoot.CreateSubKey("norlevionochoose").SetValue("URL Protocol", "")
                Registry.ClassesRoot.CreateSubKey("norlevionochoose").CreateSubKey("Defaulticon").SetValue("", norlevionochoose_command() & ",0")
                Registry.ClassesRoot.CreateSubKey("norlevionochoose").CreateSubKey("shell").CreateSubKey("open").CreateSubKey("command").SetValue("", """" & norlevionochoose_command() & """ ""%1""")

                Registry.ClassesRoot.CreateSubKey("norleviosetup").SetValue("", "URL: norleviosetup")
                Registry.ClassesRoot.CreateSubKey("norleviosetup").SetValue("URL Protocol", "")
                Registry.ClassesRoot.CreateSubKey("norleviosetup").CreateSubKey("Defaulticon").SetValue("", norleviosetup_command() & ",0")
                Registry.ClassesRoot.CreateSubKey("norleviosetup").CreateSubKey("shell").CreateSubKey("open").CreateSubKey("command").SetValue("", """" & norleviosetup_command() & """ ""%1""")
            Catch ex As Exception
                MsgBox("Error registering URI Scheme: " & ex.Message)
            End Try
        Else
            'we do NOT have the appropriate elevated permissions
            MsgBox("You must run this application as a user with administrative privileges over the machine in order to Register the URI schemas. This is usually only required once, when you first setup this software or if you have another reason to manually re-register the schema.", MsgBoxStyle.Exclamation)

        End If
        ' The identity is disposed on both the elevated and non-elevated paths.
        currentWindowsId.Dispose()
    End Sub

    Function Is_norleviochoose_URISchemaRegistered()
        Dim regKey As RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("norleviochoose")

        Try
            If regKey Is Nothing Then
                Return False
            Else
                ' Registry key names are case-insensitive, so "Shell" opens the "shell" key
                ' written at registration.
                Dim cmd = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("norleviochoose").OpenSubKey("Shell").OpenSubKey("Open").OpenSubKey("Command").GetValue("")
                If Not cmd Is Nothing Then
                    ' Only the exact path of the current executable counts as registered. After
                    ' the program is moved, this returns False and a re-register is needed.
                    If """" & norleviochoose_command() & """" = cmd.ToString.Replace(" ""%1""", "") Then
                        Return True
                    Else
                        'the value in registry did not match the currently running application location. Re-register the schema.
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' Any failure, including a missing Shell, Open or Command subkey, is reported and
            ' treated as not registered.
            MsgBox("Error checking URI Scheme: " & ex.Message)
            Return False
        Finally
            If regKey IsNot Nothing Then regKey.Close()
        End Try
    End Function

    Function Is_norlevionochoose_URISchemaRegistered()
        Dim regKey As RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("norlevionochoose")

        Try
            If regKey Is Nothing Then
                Return False
            Else
                Dim cmd = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("norlevionochoose").OpenSubKey("Shell").OpenSubKey("Open").OpenSubKey("Command").GetValue("")
                If Not cmd Is Nothing Then
                    If """" & norlevionochoose_command() & """" = cmd.ToString.Replace(" ""%1""", "") Then
                        Return True
                    Else
                        'the value in registry did not match the currently running application location. Re-register the schema.
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            MsgBox("Error checking URI Scheme: " & ex.Message)
            Return False
        Finally
            If regKey IsNot Nothing Then regKey.Close()
        End Try
    End Function

    Function Is_norleviosetup_URISchemaRegistered()
        Dim regKey As RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("norleviosetup")

        Try
            If regKey Is Nothing Then
                Return False
            Else
                Dim cmd = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("norleviosetup").OpenSubKey("Shell").OpenSubKey("Open").OpenSubKey("Command").GetValue("")
                If Not cmd Is Nothing Then
                    If """" & norleviosetup_command() & """" = cmd.ToString.Replace(" ""%1""", "") Then
                        Return True
                    Else
                        'the value in registry did not match the currently running application location. Re-register the schema.
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            MsgBox("Error checking URI Scheme: " & ex.Message)
            Return False
        Finally
            If regKey IsNot Nothing Then regKey.Close()
        End Try
    End Function

End Module
