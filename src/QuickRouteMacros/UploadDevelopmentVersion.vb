' Bumps the version in each listed project's AssemblyInfo.cs and in the setup project, runs a
' batch build in the IDE, then uploads the built installer by FTP and reports the new development
' version to a web page. The A_, B_ and C_ macros are run in that order by hand. C_ names the
' uploaded file from the UI project's AssemblyInfo.cs, so it relies on A_ having written the
' version there and on B_ having built the installer. The AssemblyInfo.cs files are the only place
' the version is kept between steps.
Imports EnvDTE
Imports EnvDTE80
Imports System.Net
Imports System.IO
Imports System.Text

Namespace QuickRouteMacros
Public Module UploadDevelopmentVersion

    ''' <summary>
    ''' The prompt's default is the UI project's current AssemblyVersion. Text that System.Version
    ''' cannot parse throws at the first SetVersion call, before any file is written.
    ''' </summary>
    Public Sub A_SetNewVersion()
        Dim versionString As String = InputBox("Enter version", , GetVersion("C:\dev\QuickRoute\trunk\QuickRoute.UI").ToString)

        SetVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\GPSDeviceReaders\GarminUSBReader")
        SetVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\GPSDeviceReaders\PolarRS800CXReader")
        SetVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\Publishers\DOMAPublisher")
        SetVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\QuickRoute.BusinessEntities")
        SetVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\QuickRoute.Common")
        SetVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\QuickRoute.Controls")
        SetVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\QuickRoute.PropertyControls")
        SetVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\QuickRoute.Resources")
        SetVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\QuickRoute.UI")

        ' The setup project gets the same version without its revision part, plus a new
        ' ProductCode.
        SetSetupVersion(New System.Version(versionString), "C:\dev\QuickRoute\trunk\QuickRoute.Setup\QuickRoute.Setup.vdproj")
    End Sub

    Public Sub B_Build()
        ' Runs the IDE's Batch Build command through the context-static DTE field.
        DTE.ExecuteCommand("Build.BatchBuild")
    End Sub

    Public Sub C_Upload()
        ' An upload error is shown in a message box, and the page is then left as it is.
        If Not UploadFileUsingFTP("ftp://www.routedownloads.example/quickroute/download/QuickRoute_" & GetVersion("C:\dev\QuickRoute\trunk\QuickRoute.UI").ToString & "_Setup.msi", "C:\dev\QuickRoute\trunk\QuickRoute.Setup\Release\QuickRoute.Setup.msi", "<ftp-user>", "<ftp-password>") Then Exit Sub
        SetDevelopmentVersionOnWebpage(GetVersion("C:\dev\QuickRoute\trunk\QuickRoute.UI"))
        MsgBox("Succeeded!")
    End Sub

#Region " Upload file using FTP "
    ''' <summary>
    ''' Any exception is shown with its full text and returned as False rather than thrown, so
    ''' callers only test the result.
    ''' </summary>
    Private Function UploadFileUsingFTP(ByVal CompleteFTPPath As String, ByVal CompleteLocalPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
        'Create an instance of the WebClient object, pass the username, and password
        Dim client As New WebClient()
        Try
            client.Credentials = New System.Net.NetworkCredential(UName, PWD)

            'Make the actual call to the FTP Site to upload the file...
            client.UploadFile(CompleteFTPPath, CompleteLocalPath)
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        Finally
            'Clean up!
            client.Dispose()
        End Try
    End Function
#End Region

    Private Sub SetDevelopmentVersionOnWebpage(ByVal version As System.Version)
        Dim client As New WebClient()
        client.DownloadString("http://www.routedownloads.example/quickroute/download/set_development_version.php?version=" & version.Major.ToString & "." & version.Minor.ToString & "." & version.Build.ToString)
        client.Dispose()
    End Sub

    Private Function GetVersion(ByVal projectFolder As String) As System.Version
        Dim versionString As String
        Using sr As StreamReader = New StreamReader(projectFolder & "\Properties\AssemblyInfo.cs")
            Dim line As String
            Do Until sr.EndOfStream
                line = sr.ReadLine
                If line.Contains("AssemblyVersion") Then
                    versionString = line.Substring(line.IndexOf("""") + 1, line.LastIndexOf("""") - line.IndexOf("""") - 1)
                    GetVersion = New System.Version(versionString)
                    Exit Do
                End If
            Loop
        End Using
    End Function

    ''' <summary>
    ''' Rebuilds the file in memory and writes it back over itself. The reader is closed first so
    ''' that the same path can be opened for writing.
    ''' </summary>
    Private Sub SetVersion(ByVal version As System.Version, ByVal projectFolder As String)
        Dim sr As StreamReader = New StreamReader(projectFolder & "\Properties\AssemblyInfo.cs")
        Dim sb As New StringBuilder
        Dim line As String
        Do Until sr.EndOfStream
            line = sr.ReadLine
            If line.Contains("AssemblyVersion") Or line.Contains("AssemblyFileVersion") Then
                Dim i1, i2 As Integer
                i1 = line.IndexOf("""") + 1
                ' i2 is one before the last quote, so Substring(i2 + 1) keeps that quote and the
                ' rest of the line, such as ")].
                i2 = line.LastIndexOf("""") - 1

                sb.Append(line.Substring(0, i1))
                sb.Append(version.ToString)
                sb.Append(line.Substring(i2 + 1))
                sb.AppendLine()
            Else
                sb.AppendLine(line)
            End If
        Loop
        sr.Close()

        Dim sw As New System.IO.StreamWriter(projectFolder & "\Properties\AssemblyInfo.cs")
        sw.Write(sb.ToString)
        sw.Close()
    End Sub

    Private Sub SetSetupVersion(ByVal version As System.Version, ByVal projectFileName As String)
        Dim sr As StreamReader = New StreamReader(projectFileName)
        Dim sb As New StringBuilder
        Dim line As String
        Do Until sr.EndOfStream
            line = sr.ReadLine
            If line.Contains("ProductVersion") Then
                Dim i1, i2 As Integer
                ' Keeps everything up to the first colon, so a line like "ProductVersion" =
                ' "8:1.0.0" keeps its "8: and closing quote, and only 1.0.0 is replaced.
                i1 = line.IndexOf(":") + 1
                i2 = line.LastIndexOf("""") - 1

                sb.Append(line.Substring(0, i1))
                sb.Append(version.Major.ToString + "." + version.Minor.ToString + IIf(version.Build = -1, "", "." + version.Build.ToString))
                sb.Append(line.Substring(i2 + 1))
                sb.AppendLine()
            ElseIf line.Contains("ProductCode") Then
                Dim i1, i2 As Integer
                i1 = line.IndexOf(":") + 1
                i2 = line.LastIndexOf("""") - 1

                sb.Append(line.Substring(0, i1))
                ' Each run writes a fresh uppercase GUID in braces, so no two version bumps share
                ' a ProductCode.
                sb.Append("{" & Guid.NewGuid.ToString.ToUpper & "}")
                sb.Append(line.Substring(i2 + 1))
                sb.AppendLine()
            Else
                sb.AppendLine(line)
            End If
        Loop
        sr.Close()

        Dim sw As New System.IO.StreamWriter(projectFileName)
        sw.Write(sb.ToString)
        sw.Close()
    End Sub

End Module
End Namespace
