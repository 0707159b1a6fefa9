' The maker's update check (its library is not to be had; written here from RTQuotesXLManager.RunAutoupdate):
' reads the version file at URLHomeVersion, compares it with the installed version and says whether a
' newer one exists, offering the download and news pages.
Imports System.Net
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Microsoft.Win32

Public Class AutoUpdate

    Public Property URLHomeVersion As String
    Public Property URLHomeDownload As String
    Public Property URLHomeNews As String
    Public Property NameProduct As String
    ''' <summary>The key under HKEY_CURRENT_USER that holds the installed version.</summary>
    Public Property HKEYCU As String
    ''' <summary>The value name of the installed version under HKEYCU.</summary>
    Public Property KeyReestr As String

    ''' <summary>Every message goes through this (MsgBox by default), so that a test can answer for the user.</summary>
    Public Shared ShowMessage As Func(Of String, MsgBoxStyle, String, MsgBoxResult) =
        Function(prompt, buttons, title) MsgBox(prompt, buttons, title)

    ''' <summary>
    ''' shown True: the user asked, so every outcome is told. shown False: a silent check that runs only
    ''' when automatic checks are on and speaks only of a newer version. The flag is kept as passed.
    ''' The installed version is the registry value, else the version of the calling assembly.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub RunAutoupdate(ByRef automatically As Boolean, shown As Boolean)
        If Not shown AndAlso Not automatically Then Return

        Dim installed As Version = InstalledVersion(Assembly.GetCallingAssembly())
        Dim latest As Version
        Try
            Using client As New WebClient()
                latest = Full(New Version(client.DownloadString(URLHomeVersion).Trim().Split(ControlChars.Lf)(0).Trim()))
            End Using
        Catch ex As Exception
            If shown Then ShowMessage(ex.Message, MsgBoxStyle.Critical, NameProduct)
            Return
        End Try

        If latest > installed Then
            Select Case ShowMessage(String.Format("A new version of {0} is available: {1} (installed: {2})." & vbCrLf & vbCrLf &
                                                  "Yes: open the download page {3}" & vbCrLf & "No: read the news {4}",
                                                  NameProduct, latest, installed, URLHomeDownload, URLHomeNews),
                                    MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Information, NameProduct)
                Case MsgBoxResult.Yes
                    Process.Start(URLHomeDownload)
                Case MsgBoxResult.No
                    Process.Start(URLHomeNews)
            End Select
        ElseIf shown Then
            ShowMessage(String.Format("Your copy of {0} is current (version {1}).", NameProduct, installed),
                        MsgBoxStyle.Information, NameProduct)
        End If
    End Sub

    Private Function InstalledVersion(caller As Assembly) As Version
        Dim saved As Object = Nothing
        Try
            saved = Registry.GetValue("HKEY_CURRENT_USER\" & HKEYCU.TrimEnd("\"c), KeyReestr, Nothing)
        Catch ex As Exception
        End Try
        If saved IsNot Nothing Then
            Dim v As Version = Nothing
            If Version.TryParse(saved.ToString().Trim(), v) Then Return Full(v)
        End If
        Return Full(caller.GetName().Version)
    End Function

    ''' <summary>"1.2" and "1.2.0.0" compare equal.</summary>
    Private Shared Function Full(v As Version) As Version
        Return New Version(v.Major, v.Minor, Math.Max(v.Build, 0), Math.Max(v.Revision, 0))
    End Function

End Class
