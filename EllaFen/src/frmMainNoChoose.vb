Imports System.Net
Imports Newtonsoft.Json

''' <summary>
''' Does a single print job with no user choices: it starts the background work on load and closes
''' itself as soon as that work ends.
''' </summary>
Public Class frmMainNoChoose

    Protected ImageList1Idx As Integer = 0

    Private Sub frmMainNoChoose_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The title shows the linker timestamp of the calling assembly.
        Me.Text = "PELDELIN Print By Association - v2.1 (" & RetrieveLinkerTimestamp.RetrieveLinkerTimestamp() & ")"
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Cycles PictureBox1 through ImageList1. The index wraps to 0 when it reaches the image count.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        If ImageList1Idx = ImageList1.Images.Count Then
            ImageList1Idx = 0
        End If

        PictureBox1.Image = ImageList1.Images(ImageList1Idx)
        ImageList1Idx += 1
    End Sub


    ''' <summary>
    ''' Expects one command-line argument: a URL with a custom scheme. It downloads the JSON print
    ''' job from that URL and picks the printer, report and margin from the per-user registry. Then
    ''' it prints through cPrintWithoutChoose. Any failure is shown in a message box.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim ReportPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\SelriNix\PTIPBAv2\Reports\"
        Dim PrinterName As String
        Dim ReportName As String
        Dim MarginFactor As Double
        Dim PrintData As String
        Dim jsonResponseObj As JSON_result
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim RegSetting As String = "SOFTWARE\\SelriNix\\PTIPBAv2"
        Dim ps As New ProxyServerSettings(RegSetting)

        Try
            Dim cmdLineArgs As String()
            cmdLineArgs = Environment.GetCommandLineArgs()
            'first line is always executable name
            ' so if its not 2, error out
            If cmdLineArgs.Count() <> 2 Then
                ' The argument count includes the executable path, so this reports only the
                ' user-supplied arguments.
                Throw New ArgumentException("Incorrect number of arguments. " + (cmdLineArgs.Count() - 1).ToString + " given")
            End If

            Console.WriteLine(cmdLineArgs(0))
            Dim webaddr As String = cmdLineArgs(1)


            ' Swaps the custom scheme text for https so the URL can be downloaded.
            webaddr = webaddr.Replace("norlevionochoose", "https")
            Console.WriteLine(webaddr)

            Using Client As New WebClient
                ' Sends the executable path and build time with the request.
                Client.Headers.Add("VersionInfo", Application.ExecutablePath & " (" & RetrieveLinkerTimestamp.RetrieveLinkerTimestamp() & ")")
                If ps.ProxyRequired Then
                    Client.Proxy = ps.wp()
                End If

                PrintData = Client.DownloadString(webaddr)
            End Using
            Console.WriteLine(PrintData)
            jsonResponseObj = JsonConvert.DeserializeObject(Of JSON_result)(PrintData)
            Console.WriteLine("LabelType=" + jsonResponseObj.labeltype)
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegSetting, True)
            If regKey Is Nothing Then
                Throw New Exception("No saved settings found. You must setup the PELDELIN Print By Assosication application before trying to print from the website")
            Else
                ' Manifests use the manifest printer and report. Every other label type uses the
                ' label settings, and unknown types are rejected later by cPrintWithoutChoose.
                If jsonResponseObj.labeltype = "manifest" Then
                    'read manifest settings
                    PrinterName = regKey.GetValue("ManifestPrinterName")
                    ' Any .rdlc extension is stripped here and added back when the report is
                    ' passed to the printer class.
                    ReportName = ReportPath & regKey.GetValue("ManifestReportName").Replace(".rdlc", "")
                Else
                    'read label settings
                    PrinterName = regKey.GetValue("LabelPrinterName")
                    ReportName = ReportPath & regKey.GetValue("LabelReportName").Replace(".rdlc", "")
                End If

                ' The default of 80 applies when no value is saved. Export then replaces the
                ' factor based on paper size.
                MarginFactor = regKey.GetValue("MarginFactor", 80)


            End If
            Console.WriteLine("PrinterName=" + PrinterName)
            Console.WriteLine("ReportName=" + ReportName)

            DebugCopyReports.DebugCopyRdl2RdlcReports(ReportName)
            Dim objp As cPrintWithoutChoose
            Console.WriteLine("Report Generation Starting")
            objp = New cPrintWithoutChoose(ReportName + ".rdlc", PrinterName, jsonResponseObj, MarginFactor)
            Console.WriteLine("Report Generation Finishing")
            ' Printing is already done inside the constructor, so disposing right after it only
            ' releases the page streams.
            objp.Dispose()
            Console.WriteLine("Report Generation Disposed")
            objp = Nothing
            Console.WriteLine("Report Generation Nothing")

        Catch ex As Exception
            MsgBox("An error occured: " + ex.Message)
        Finally
            ' Closes the registry key whether or not printing succeeded.
            If regKey IsNot Nothing Then regKey.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form after every run, success or failure.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Me.Close()
    End Sub
End Class
