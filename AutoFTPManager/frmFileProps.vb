' Properties dialog for one remote file or folder. The constructor only stores the path, the
' folder flag and a "*"-separated attribute string; nothing is shown until OnLoad calls
' FillRemoteAttribs. That method splits the string into permissions, two time parts and a size,
' fills the labels and the nine permission checkboxes, and loads one icon that serves as both the
' picture and the window icon. Each routine sends any exception to the frmSendError dialog instead
' of letting it escape.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Namespace AutoFTPManager
Partial Public Class frmFileProps
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The path is used with "/" as the separator throughout, so it is expected in remote form.
    ''' </summary>
    Private m_sPath As String
    Private m_bIsLocal As Boolean
    ''' <summary>
    ''' Expected layout is permissions*timepart*timepart*size, read by index 0 to 3 in
    ''' FillRemoteAttribs.
    ''' </summary>
    Private m_sRemoteAttribString As String
    Private m_bIsFolder As Boolean

    ''' <summary>
    ''' The arguments are only stored here; they are read later in OnLoad, so changing a field after
    ''' construction but before the form loads still takes effect.
    ''' </summary>
    Public Sub New(ByVal sFullPath As String, ByVal bIsLocal As Boolean, ByVal bIsFolder As Boolean, Optional ByVal sRemoteAttribString As String = Nothing)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.m_sPath = sFullPath
        Me.m_bIsLocal = bIsLocal
        Me.m_bIsFolder = bIsFolder
        Me.m_sRemoteAttribString = sRemoteAttribString

    End Sub


    ''' <summary>
    ''' The base OnLoad runs first so any Load handlers fire before the labels are filled.
    ''' FillRemoteAttribs catches its own errors, so this handler only sees what escapes that
    ''' method.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Try
            FillRemoteAttribs()
        Catch ex As Exception
            Dim bugBox As New frmSendError
            With bugBox
                .FormNameForBug = "frmFileProps"
                .SubroutineNameForBug = "onLoad"
                .ErrDescriptionForBug = ex.Message
                ' Errn is always -1 here because a .NET exception carries no numeric error code.
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            bugBox.ShowDialog()
        End Try
    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Closing from inside a modal ShowDialog only hides the form, and control returns to
            ' the caller.
            Me.Close()
        Catch ex As Exception
            Dim bugBox As New frmSendError
            With bugBox
                .FormNameForBug = "frmFileProps"
                .SubroutineNameForBug = "cmdOK_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            bugBox.ShowDialog()
        End Try
    End Sub


    ''' <summary>
    ''' Both branches read the same attribute fields and differ only in the type text, the size
    ''' format and the icon source. If the attribute string is Nothing, Split throws. If it has
    ''' fewer than four parts, an index is out of range. Either failure lands in the catch at the
    ''' end, leaving the remaining labels unset.
    ''' </summary>
    Private Function FillRemoteAttribs()
        Try
            If Me.m_bIsFolder = True Then 'we are dealing with a folder
                Dim sParts() As String = Me.m_sRemoteAttribString.Split("*"c)
                Me.lblRemotePName.Text = GetFileTitle(Me.m_sPath, "/") '-lets take just the filename (should work on both windows and unix, since theyeach have a common HF character - given Ofc fnames donot contain this HC - backslash and fwdslash resp.
                Me.lblRemotePLocation.Text = GetParentFolder(Me.m_sPath, "/")
                Me.lblRemotePType.Text = "File folder"
                ' Folders show the raw byte count with no KB conversion.
                Me.lblRemotePSize.Text = sParts(3) & " bytes"
                ' Parts 1 and 2 are joined with a space, so a listing that splits date and time
                ' keeps them together.
                Me.lblRemotePCreateTime.Text = sParts(1) & " " & sParts(2)
                ' Only a full ten-character mode string is read. Index 0 is the entry-type
                ' character and is skipped. Indexes 1 to 3 are owner, 4 to 6 are group and 7 to 9
                ' are others. For "-rw-r--r--" this checks owner read and write, group read and
                ' other read. Boxes are only ever set to checked here, never cleared.
                If sParts(0).Length = 10 Then
                    If sParts(0)(1) = "r" Then : Me.chkRemoteOR.Checked = True : End If
                    If sParts(0)(2) = "w" Then : Me.chkRemoteOW.Checked = True : End If
                    If sParts(0)(3) = "x" Then : Me.chkRemoteOX.Checked = True : End If
                    If sParts(0)(4) = "r" Then : Me.chkRemoteGR.Checked = True : End If
                    If sParts(0)(5) = "w" Then : Me.chkRemoteGW.Checked = True : End If
                    If sParts(0)(6) = "x" Then : Me.chkRemoteGX.Checked = True : End If
                    If sParts(0)(7) = "r" Then : Me.chkRemoteOtR.Checked = True : End If
                    If sParts(0)(8) = "w" Then : Me.chkRemoteOtW.Checked = True : End If
                    If sParts(0)(9) = "x" Then : Me.chkRemoteOtX.Checked = True : End If
                End If

                'now let's do something for the icons
                'add the folder icon
                Dim sExt() As String = Me.m_sPath.Split("."c)
                Dim folderIcon As System.Drawing.Icon = modGetLocalIcon.getDirIcon(Application.UserAppDataPath, True)
                ' Clearing first keeps the list at a single image, so Item(0) is always the icon
                ' just added.
                Me.imlPropMain.Images.Clear()
                Me.imlPropMain.Images.Add(folderIcon)

                Me.picRemoteIcon.Image = imlPropMain.Images.Item(0)

                Me.Text = GetFileTitle(Me.m_sPath, "/") & " properties"

                Me.Icon = folderIcon

            Else
                'we are dealing with a file
                Dim sParts() As String = Me.m_sRemoteAttribString.Split("*"c)
                Me.lblRemotePName.Text = GetFileTitle(Me.m_sPath, "/") '-lets take just the filename (should work on both windows and unix, since theyeach have a common HF character - given Ofc fnames donot contain this HC - backslash and fwdslash resp.
                Me.lblRemotePLocation.Text = GetParentFolder(Me.m_sPath, "/")
                Me.lblRemotePType.Text = "File"
                ' Val gives 0 for non-numeric text. The fifth FormatNumber argument turns on digit
                ' grouping. For example, "2048" becomes "2.00 KB (2048 bytes)".
                Me.lblRemotePSize.Text = FormatNumber(Val(sParts(3)) / 1024D, 2, TriState.UseDefault, TriState.UseDefault, TriState.True) & " KB " & "(" & sParts(3) & " bytes)"
                Me.lblRemotePCreateTime.Text = sParts(1) & " " & sParts(2)
                If sParts(0).Length = 10 Then
                    If sParts(0)(1) = "r" Then : Me.chkRemoteOR.Checked = True : End If
                    If sParts(0)(2) = "w" Then : Me.chkRemoteOW.Checked = True : End If
                    If sParts(0)(3) = "x" Then : Me.chkRemoteOX.Checked = True : End If
                    If sParts(0)(4) = "r" Then : Me.chkRemoteGR.Checked = True : End If
                    If sParts(0)(5) = "w" Then : Me.chkRemoteGW.Checked = True : End If
                    If sParts(0)(6) = "x" Then : Me.chkRemoteGX.Checked = True : End If
                    If sParts(0)(7) = "r" Then : Me.chkRemoteOtR.Checked = True : End If
                    If sParts(0)(8) = "w" Then : Me.chkRemoteOtW.Checked = True : End If
                    If sParts(0)(9) = "x" Then : Me.chkRemoteOtX.Checked = True : End If
                End If

                Dim fileIcon As Icon

                Dim lngDoneIcon As System.IntPtr
                ' The last piece after "." is taken as the extension, so "a.tar.gz" gives ".gz". A
                ' name with no dot yields the whole path as the piece.
                Dim sExt() As String = Me.m_sPath.Split("."c)
                Try
                    ' Any failure while looking up or wrapping the handle falls back to the
                    ' default icon, so the form still gets an icon.
                    lngDoneIcon = modIconFromReg.getHndToIcon("." & sExt(UBound(sExt)), True)
                    fileIcon = System.Drawing.Icon.FromHandle(lngDoneIcon)
                Catch ex As Exception
                    fileIcon = modGetLocalIcon.getDefaultIcon(True)
                End Try
                Me.imlPropMain.Images.Clear()
                Me.imlPropMain.Images.Add(fileIcon)
                Me.picRemoteIcon.Image = imlPropMain.Images.Item(0)
                Me.Text = GetFileTitle(Me.m_sPath, "/") & " properties"

                Me.Icon = fileIcon

            End If

        Catch ex As Exception
            Dim bugBox As New frmSendError
            With bugBox
                .FormNameForBug = "frmFileProps"
                .SubroutineNameForBug = "FillRemoteAttribs"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            bugBox.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Builds "Weekday, Month, day, year, time". The day and month names are fixed English text,
    ''' while the time part follows the current culture through ToLongTimeString.
    ''' </summary>
    Private Function GetDateString(ByVal dtDate As DateTime) As String
        Try
            Dim sDayOfWeekString As String
            Select Case dtDate.DayOfWeek
                Case DayOfWeek.Sunday : sDayOfWeekString = "Sunday"
                Case DayOfWeek.Monday : sDayOfWeekString = "Monday"
                Case DayOfWeek.Tuesday : sDayOfWeekString = "Tuesday"
                Case DayOfWeek.Wednesday : sDayOfWeekString = "Wednesday"
                Case DayOfWeek.Thursday : sDayOfWeekString = "Thursday"
                Case DayOfWeek.Friday : sDayOfWeekString = "Friday"
                Case DayOfWeek.Saturday : sDayOfWeekString = "Saturday"
            End Select
            Select Case dtDate.Month
                Case 1 : sDayOfWeekString = sDayOfWeekString & ", " & "January"
                Case 2 : sDayOfWeekString = sDayOfWeekString & ", " & "February"
                Case 3 : sDayOfWeekString = sDayOfWeekString & ", " & "March"
                Case 4 : sDayOfWeekString = sDayOfWeekString & ", " & "April"
                Case 5 : sDayOfWeekString = sDayOfWeekString & ", " & "May"
                Case 6 : sDayOfWeekString = sDayOfWeekString & ", " & "June"
                Case 7 : sDayOfWeekString = sDayOfWeekString & ", " & "July"
                Case 8 : sDayOfWeekString = sDayOfWeekString & ", " & "August"
                Case 9 : sDayOfWeekString = sDayOfWeekString & ", " & "September"
                Case 10 : sDayOfWeekString = sDayOfWeekString & ", " & "October"
                Case 11 : sDayOfWeekString = sDayOfWeekString & ", " & "November"
                Case 12 : sDayOfWeekString = sDayOfWeekString & ", " & "December"
            End Select
            ' Day and Year are numbers joined by string concatenation, with no zero padding, so
            ' day 5 stays "5".
            sDayOfWeekString = sDayOfWeekString & ", " & dtDate.Day

            sDayOfWeekString = sDayOfWeekString & ", " & dtDate.Year
            sDayOfWeekString = sDayOfWeekString & ", " & dtDate.ToLongTimeString

            Return sDayOfWeekString
        Catch ex As Exception
            Dim bugBox As New frmSendError
            With bugBox
                .FormNameForBug = "frmFileProps"
                .SubroutineNameForBug = "GetDateString"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ' After the error dialog, the function falls off its end and returns Nothing.
            bugBox.ShowDialog()
        End Try
    End Function

End Class
End Namespace
