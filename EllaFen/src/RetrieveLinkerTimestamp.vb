Imports System.Reflection
Imports System.IO

Public Module RetrieveLinkerTimestamp
    Private Const c_PeHeaderOffset As Integer = 60
    Private Const c_LinkerTimestampOffset As Integer = 8

    ''' <summary>
    ''' Returns the linker TimeDateStamp from a PE file's header as a DateTime. It reads only the
    ''' first 2048 bytes, so both header offsets it follows must fall inside that buffer.
    ''' </summary>
    Private Function RetrieveLinkerTimestamp(ByVal filePath As String) As DateTime
        Dim b As Byte() = New Byte(2047) {}
        Dim s As Stream = Nothing

        Try
            s = New FileStream(filePath, FileMode.Open, FileAccess.Read)
            s.Read(b, 0, 2048)
        Finally
            If s IsNot Nothing Then
                s.Close()
            End If
        End Try

        ' Offset 60 of the DOS header holds the file offset of the PE signature. The timestamp
        ' sits 8 bytes past it, after the 4-byte signature, the machine field and the section
        ' count.
        Dim i As Integer = BitConverter.ToInt32(b, c_PeHeaderOffset)
        Dim SecondsSince1970 As Integer = BitConverter.ToInt32(b, i + c_LinkerTimestampOffset)
        Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)
        dt = dt.AddSeconds(SecondsSince1970)
        ' The stamp counts seconds from 1970 in UTC, so the current zone's offset is added to show
        ' local time.
        dt = dt.Add(TimeZone.CurrentTimeZone.GetUtcOffset(dt))
        Return dt
    End Function

    ''' <summary>
    ''' GetCallingAssembly makes the result the build time of whichever assembly calls this
    ''' overload.
    ''' </summary>
    Public Function RetrieveLinkerTimestamp() As DateTime
        Dim filePath = System.Reflection.Assembly.GetCallingAssembly().Location
        Return RetrieveLinkerTimestamp(filePath)
    End Function
End Module
