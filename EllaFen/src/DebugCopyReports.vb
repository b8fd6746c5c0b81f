Public Module DebugCopyReports
    ''' <summary>
    ''' In a debug build, a report definition (.rdl) standing beside the template replaces the
    ''' template (.rdlc), so that the edited report is the one used. ReportName has no extension.
    ''' </summary>
    Public Sub DebugCopyRdl2RdlcReports(ByVal ReportName As String)
#If DEBUG Then
        If System.IO.File.Exists(ReportName & ".rdl") Then
            System.IO.File.Copy(ReportName & ".rdl", ReportName & ".rdlc", True)
        End If
#End If
    End Sub
End Module
