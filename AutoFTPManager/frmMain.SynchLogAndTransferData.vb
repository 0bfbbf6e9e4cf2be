' Builds the HTML log of a profile's synchronization or preview, and keeps the Stop toolbar button
' and menu item in line with the selected tree node, tab and the state of the tracked
' synchronization threads. Scan results arrive through the eScanningCompleted handler and are
' stored per profile on the arSynchControls entry found by getProfileControlsIndex. The Get…
' methods read those results back, so they return values only after a scan has completed for that
' profile. ContinueFileTransfer starts a synchronization under the bIsSynchComplete guard and
' oSynchMutex, and appends an arUdtSynch entry; ChangeStopEnablityForTransfer later searches those
' entries to decide whether Stop is enabled.
Imports System.Threading
Imports System.IO
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFMLoggingFunctions.modLog
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports RasUtilities.ras
Imports acComboBoxList.ImageComboBoxItem
Imports acComboBoxList.ImageComboBox
Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Variable declarations "

    Private b As Integer
    Private Const HTML_PROFILE_DETAIL = "	<tr>		<td width=" & Chr(34) & "25%" & Chr(34) & " bgcolor=" & Chr(34) & "#e0e0e0" & Chr(34) & "><b>@Heading</b></td>" & vbCrLf & _
    "		<td width=" & Chr(34) & "75%" & Chr(34) & ">@parameter</td> " & vbCrLf & "	</tr>"

    ' Templates of the automated-transfer logs written by CreateSynchLogInHtmlForPreview and
    ' CreateSynchLogInHtmlSynch. HTML_TITLE opens the page and the profile detail table, each
    ' section header closes the open table and starts the section's table, a row template holds
    ' the placeholders that the writer replaces, and HTML_CLOSE_TABLE starts the totals table.
    Private Const HTML_TABLE_TAG = "<table border=""1"" cellpadding=""1"" cellspacing=""0"" style=""border-collapse: collapse"" bordercolor=""#C0C0C0"" width=""100%"" bordercolorlight=""#C0C0C0"" bordercolordark=""#C0C0C0"">" & vbCrLf
    ' @profilename: the profile shown in the heading.
    Private Const HTML_TITLE = "<html lang=""en_US"">" & vbCrLf & "<head>" & vbCrLf & "<title>Automated Transfer Log</title>" & vbCrLf & "</head>" & vbCrLf & "<body>" & vbCrLf & _
    "<h1 align=""center""><span style=""font-weight: 400; text-decoration: underline"">Automated Transfer Log for profile ""@profilename"" <br><br></span></h1>" & vbCrLf & HTML_TABLE_TAG
    ' szFolderType: the section's name ("Local Folder" or "Remote Folder").
    Private Const HTML_TOP_ROW_OF_TABLE = vbCrLf & "</table>" & vbCrLf & "<br>" & vbCrLf & HTML_TABLE_TAG & _
    "	<tr>" & vbCrLf & "		<td colSpan=""2""><strong>szFolderType</strong></td>" & vbCrLf & "	</tr>" & vbCrLf & _
    "	<tr>" & vbCrLf & "		<td width=""58%"" bgcolor=""#e0e0e0""><b>Filename</b></td>" & vbCrLf & "		<td width=""42%"" bgcolor=""#e0e0e0""><b>Action</b></td>" & vbCrLf & "	</tr>" & vbCrLf
    Private Const HTML_ROW_TAG = "	<tr>" & vbCrLf & "		<td width=""58%"">@filename</td>" & vbCrLf & "		<td width=""42%"">@actionrule</td>" & vbCrLf & "	</tr>" & vbCrLf
    ''' <summary>
    ''' Heading block of a three-column section that adds a Status column; szFolderType is replaced
    ''' with the section name, and the widths 40/25/35 add up to 100%.
    ''' </summary>
    Private Const HTML_ROW_REMOTE = "	<tr>" & vbCrLf & "		<td colSpan=""3""><strong>szFolderType</strong></td>" & vbCrLf & "	</tr>" & vbCrLf & _
    "	<tr>" & vbCrLf & "		<td width=""40%"" bgcolor=""#e0e0e0""><b>Filename</b></td>" & vbCrLf & "		<td width=""25%"" bgcolor=""#e0e0e0""><b>Action</b></td>" & vbCrLf & "		<td width=""35%"" bgcolor=""#e0e0e0""><b>Status</b></td>" & vbCrLf & "	</tr>" & vbCrLf
    ''' <summary>
    ''' Closes the open table, leaves a gap and opens a new table headed by the three-column block
    ''' above.
    ''' </summary>
    Private Const HTML_TOP_ROW_OF_TABLE_SYNCH = vbCrLf & "</table>" & vbCrLf & "<br>" & vbCrLf & HTML_TABLE_TAG & HTML_ROW_REMOTE
    Private Const HTML_ROW_TAG_SYNCH = "	<tr>" & vbCrLf & "		<td width=""40%"">@filename</td>" & vbCrLf & "		<td width=""25%"">@actionrule</td>" & vbCrLf & "		<td width=""35%"">@actioncompleted</td>" & vbCrLf & "	</tr>" & vbCrLf
    Private Const HTML_CLOSE_TABLE = vbCrLf & vbCrLf & HTML_TABLE_TAG

#End Region
#Region "Private Function to convert Synchronization log in HTML file on desired path "
    ''' <summary>
    ''' Writes the selected profile's synchronization log to szfilename as an HTML page, or for a
    ''' preview tab its queued actions. The page holds a header, a profile detail table, then a
    ''' Local Folder and a Remote Folder section built in two passes over the same list view, and
    ''' finally a totals table. Whether the selected tab's title contains "preview" or "synchronize"
    ''' decides the heading, the list view used and the layout of the totals.
    ''' </summary>
    Private Function CreateSynchLogInHtmlFormat(ByVal szfilename As String)
        Dim sTmpHtml As String
        Dim iserverupload As Integer
        Dim iserverdelete As Integer
        Dim iCopiedCount As Integer
        Dim iFolderType As Integer
        Dim llistview As ListView
        Dim iRow As Integer
        Dim swSynchFile As System.IO.StreamWriter
        Dim udtProfileRec As udtProfileRec
        Dim llLocalDeleted As Integer
        Dim iControlIndex As Integer
        Dim succesContains As Boolean
        Dim lUdtSynchControls As New udtSynchControls
        Dim profilename As String
        ' A synchronize tab title holds the profile description before " [", so a title "Backup
        ' [Synchronize]" gives "Backup". GetProfileNameForDesc maps that description to the
        ' internal profile name. Other tabs take the description from the selected profile tree
        ' node. The title must contain " [" for the Substring call.
        If _filler.SelectedTab.Title.ToLower.IndexOf("synchronize") <> -1 Then
            profilename = _filler.SelectedTab.Title.Substring(0, _filler.SelectedTab.Title.IndexOf(" ["))
            profilename = GetProfileNameForDesc(profilename)
        Else
            profilename = Me.trvProfiles.SelectedNode.Text
            profilename = GetProfileNameForDesc(profilename)
        End If
        ' getProfileControlsIndex gives -1 when the profile has no synch controls;
        ' lUdtSynchControls then keeps its freshly constructed default value.
        iControlIndex = getProfileControlsIndex(profilename)

        If iControlIndex <> -1 Then
            lUdtSynchControls = arSynchControls(iControlIndex).GetProfileSynchControls
        End If
        ' ProfileRead supplies only the local and remote folders for the detail table. The
        ' displayed profile name comes from the tree node text, which is the description, not the
        ' internal name.
        udtProfileRec = ProfileRead(profilename)
        sTmpHtml = "<html lang=" & Chr(34) & "en_US" & Chr(34) & ">" & vbCrLf & _
        "<title>Auto FTP Manager Log</title>" & vbCrLf & _
        "</head> " & vbCrLf & " <body>" & vbCrLf & _
        "<h1 align=" & Chr(34) & "center" & Chr(34) & "><span style=" & Chr(34) & "font-weight: 400; text-decoration: underline" & Chr(34) & ">Synchronization Log for profile " & Chr(34) & "@profilename" & Chr(34) & " <br><br></span></h1><table border=" & Chr(34) & "1" & Chr(34) & " cellpadding=" & Chr(34) & "1" & Chr(34) & _
        " cellspacing=" & Chr(34) & "0" & Chr(34) & " style=" & Chr(34) & "border-collapse: collapse" & Chr(34) & " bordercolor=" & Chr(34) & "#C0C0C0" & Chr(34) & " width=" & Chr(34) + "100%" & Chr(34) & " bordercolorlight=" & Chr(34) & "#C0C0C0" & Chr(34) & " bordercolordark=" & Chr(34) & "#C0C0C0" & Chr(34) & ">"
        ' False as the second argument makes the writer overwrite an existing file at szfilename
        ' instead of appending to it.
        swSynchFile = New System.IO.StreamWriter(szfilename, False)
        ' The profile name is substituted first and "Synchronization" is replaced afterwards, so
        ' the heading reads "Preview Synchronization Log for profile ...".
        If _filler.SelectedTab.Title.ToLower.IndexOf("preview") <> -1 Then
            sTmpHtml = sTmpHtml.Replace("@profilename", trvProfiles.SelectedNode.Text).Replace("Synchronization", "Preview Synchronization")
        Else
            sTmpHtml = sTmpHtml.Replace("@profilename", trvProfiles.SelectedNode.Text)
        End If
        swSynchFile.Write(sTmpHtml)

        sTmpHtml = HTML_PROFILE_DETAIL
        ' Time of writing, in month/day/year with a 12-hour hh:mm and an AM/PM marker. The same
        ' template is reused for every row because Replace returns a new string and leaves
        ' sTmpHtml unchanged.
        swSynchFile.Write(sTmpHtml.Replace("@Heading", "Synchronization at").Replace("@parameter", Format(Now(), "MM/dd/yyyy hh:mm tt")))
        swSynchFile.Write(sTmpHtml.Replace("@Heading", "Profile Name").Replace("@parameter", trvProfiles.SelectedNode.Text))
        swSynchFile.Write(sTmpHtml.Replace("@Heading", "Local folder").Replace("@parameter", udtProfileRec.m_sLocalFolder))
        swSynchFile.Write(sTmpHtml.Replace("@Heading", "Remote folder").Replace("@parameter", udtProfileRec.m_sRemoteFolder))
        llistview = New ListView

        llistview = lUdtSynchControls.m_olstSynchLog
        Dim transfernotsuccess As Boolean = False
        ' A preview reads the queue of pending actions and caps its output through
        ' transfernotsuccess; otherwise the completed log is read.
        If _filler.SelectedTab.Title.ToLower.IndexOf("preview") <> -1 Then
            llistview = lUdtSynchControls.m_olstSynchQueue
            transfernotsuccess = True
        Else
            llistview = lUdtSynchControls.m_olstSynchLog
            transfernotsuccess = False
        End If
        ' Counters shared by both passes: iserverupload counts files to be copied, iCopiedCount
        ' files copied, iserverdelete files to be deleted and llLocalDeleted files deleted. They
        ' are not reset between passes, so the totals cover both folders.
        succesContains = False
        iserverupload = 0
        iCopiedCount = 0
        iserverdelete = 0
        llLocalDeleted = 0
        iFolderType = 0
        ' These values serve as pass numbers. Pass 0 writes the Local Folder section (uploads and
        ' local deletions) and pass 1 the Remote Folder section (downloads and remote deletions).
        Const ACTION_SERVER_UPLOAD = 0
        Const ACTION_SERVER_DOWNLOAD = 1
        ' Runs exactly twice, with iFolderType 0 and then 1. Each pass scans every row of the same
        ' list view and keeps only the rows that belong to its side.
        Do
            ' succesContains records that this pass has written its section header. Resetting it
            ' means each header is written once, at its first matching row, and a side with no
            ' matching rows gets no header.
            succesContains = False
            For iRow = 0 To llistview.Items.Count - 1
                ' In a preview the scan stops once 100 rows have been counted as to be copied.
                ' Because iserverupload carries over, reaching 100 in the local pass makes the
                ' remote pass exit at its first row; that pass still writes its closing tag.
                If transfernotsuccess Then
                    If iserverupload = 100 Then Exit For
                End If
                ' A row belongs to the local side when its action text mentions upload, local
                ' deletion or local file deleted, or when it is an "operation delete" on a name
                ' not starting with "/". Names starting with "/" go to the remote pass.
                If iFolderType = ACTION_SERVER_UPLOAD And Not succesContains Then
                    If llistview.Items.Item(iRow).SubItems.Count = 2 Then
                        If llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("upload") >= 0 Or llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("local deletion") >= 0 Or llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("local file deleted") >= 0 Or (llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("operation delete") >= 0 And Not llistview.Items.Item(iRow).SubItems(0).Text.ToLower.StartsWith("/")) Then
                            ' Closes the detail table, or whatever table is still open, and opens
                            ' the section table. The section name and the grey column headings
                            ' follow.
                            sTmpHtml = vbCrLf + "</table>" + vbCrLf + "<br>" + vbCrLf + "<table border=" & Chr(34) & "1" & Chr(34) & " cellpadding=" & Chr(34) & "1" & Chr(34) & _
                            " cellspacing=" & Chr(34) & "0" & Chr(34) & " style=" & Chr(34) & "border-collapse: collapse" & Chr(34) & " bordercolor=" & Chr(34) & "#C0C0C0" & Chr(34) & " width=" & Chr(34) + "100%" & Chr(34) & " bordercolorlight=" & Chr(34) & "#C0C0C0" & Chr(34) & " bordercolordark=" & Chr(34) & "#C0C0C0" & Chr(34) & ">"
                            swSynchFile.Write(sTmpHtml)
                            sTmpHtml = "	<tr> " & vbCrLf & _
                           "		<td colSpan=" & Chr(34) & "2" & Chr(34) & "><strong>Local Folder</strong></td>" & vbCrLf & _
                           "	</tr>"
                            swSynchFile.Write(sTmpHtml)
                            sTmpHtml = "	<tr>" & vbCrLf & _
"		<td width=" & Chr(34) & "58%" & Chr(34) & " bgcolor=" & Chr(34) & "#e0e0e0" & Chr(34) & "><b>@filename</b></td>" & vbCrLf & _
"		<td width=" & Chr(34) & "42%" & Chr(34) & " bgcolor=" & Chr(34) & "#e0e0e0" & Chr(34) & "><b>@status</b></td>" & vbCrLf & _
"	</tr>"
                            swSynchFile.Write(sTmpHtml.Replace("@filename", "Filename").Replace("@status", "Action"))
                            ' For the rest of the pass sTmpHtml holds this data-row template; its
                            ' "@action " placeholder keeps a trailing space inside the cell.
                            sTmpHtml = "	<tr>" & vbCrLf & _
                      "		<td width=" & Chr(34) & "58%" & Chr(34) & ">@filename</td>" & vbCrLf & _
               "		<td width=" & Chr(34) & "42%" & Chr(34) & ">@action </td>" & vbCrLf & _
               "	</tr>"
                            succesContains = True
                        End If

                    End If
                ElseIf iFolderType = ACTION_SERVER_DOWNLOAD And Not succesContains Then
                    ' The remote side mirrors the local one: download, remote deletion or remote
                    ' file deleted, or an "operation delete" on a name starting with "/".
                    If llistview.Items.Item(iRow).SubItems.Count = 2 Then
                        If llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("download") >= 0 Or llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("remote deletion") >= 0 Or llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("remote file deleted") >= 0 Or (llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("operation delete") >= 0 And llistview.Items.Item(iRow).SubItems(0).Text.ToLower.StartsWith("/")) Then
                            sTmpHtml = vbCrLf + "</table>" + vbCrLf + "<br>" + vbCrLf + "<table border=" & Chr(34) & "1" & Chr(34) & " cellpadding=" & Chr(34) & "1" & Chr(34) & _
                            " cellspacing=" & Chr(34) & "0" & Chr(34) & " style=" & Chr(34) & "border-collapse: collapse" & Chr(34) & " bordercolor=" & Chr(34) & "#C0C0C0" & Chr(34) & " width=" & Chr(34) + "100%" & Chr(34) & " bordercolorlight=" & Chr(34) & "#C0C0C0" & Chr(34) & " bordercolordark=" & Chr(34) & "#C0C0C0" & Chr(34) & ">"
                            swSynchFile.Write(sTmpHtml)
                            sTmpHtml = "	<tr> " & vbCrLf & _
                          "		<td colSpan=" & Chr(34) & "2" & Chr(34) & "><strong>Remote Folder</strong></td>" & vbCrLf & _
                          "	</tr>"
                            swSynchFile.Write(sTmpHtml)
                            sTmpHtml = "	<tr>" & vbCrLf & _
"		<td width=" & Chr(34) & "58%" & Chr(34) & " bgcolor=" & Chr(34) & "#e0e0e0" & Chr(34) & "><b>@filename</b></td>" & vbCrLf & _
"		<td width=" & Chr(34) & "42%" & Chr(34) & " bgcolor=" & Chr(34) & "#e0e0e0" & Chr(34) & "><b>@status</b></td>" & vbCrLf & _
"	</tr>"
                            swSynchFile.Write(sTmpHtml.Replace("@filename", "Filename").Replace("@status", "Action"))
                            sTmpHtml = "	<tr>" & vbCrLf & _
                    "		<td width=" & Chr(34) & "58%" & Chr(34) & ">@filename</td>" & vbCrLf & _
             "		<td width=" & Chr(34) & "42%" & Chr(34) & ">@action </td>" & vbCrLf & _
             "	</tr>"
                            succesContains = True
                        End If

                    End If
                End If
                ' Every branch below that writes a row also meets its pass's header condition, so
                ' sTmpHtml is the row template whenever a row is written. Copying it lets the
                ' red-font wrapping affect only this row.
                Dim sRowHtml As String
                sRowHtml = sTmpHtml
                ' Rows without exactly two sub-items (file name and action) are ignored in both
                ' passes.
                If llistview.Items.Item(iRow).SubItems.Count = 2 Then
                    ' Any action text that contains "error" is shown in red. The wrapper keeps the
                    ' @action placeholder, so the later Replace puts the text inside the font tag.
                    If llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("error") >= 0 Then
                        sRowHtml = sRowHtml.Replace("@action", "<font color=" & Chr(34) & "#FF0000" & Chr(34) & ">@action</font>")
                    End If
                    ' Failed operations raise the "to be copied" or "to be deleted" totals but not
                    ' the done counts (iCopiedCount, llLocalDeleted). Example: three uploads with one
                    ' failure give 3 to be copied and 2 copied.
                    If llistview.Items.Item(iRow).SubItems(1).Text.ToLower.StartsWith("error") Then
                        ' A failed row is sorted by the keyword in its text and written only in
                        ' its own pass. A failed row that mentions none of these four keywords is
                        ' not written.
                        If llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("upload") >= 0 And iFolderType = ACTION_SERVER_UPLOAD Then
                            swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                            iserverupload += 1
                        ElseIf llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("download") >= 0 And iFolderType = ACTION_SERVER_DOWNLOAD Then
                            swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                            iserverupload += 1
                        ElseIf llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("local deletion") >= 0 And iFolderType = ACTION_SERVER_UPLOAD Then
                            swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                            iserverdelete += 1
                        ElseIf llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("remote deletion") >= 0 And iFolderType = ACTION_SERVER_DOWNLOAD Then
                            swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                            iserverdelete += 1
                        End If
                    ElseIf llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("upload") >= 0 And iFolderType = ACTION_SERVER_UPLOAD Then

                        ' "upload and delete" raises both the copy and the delete totals but never
                        ' llLocalDeleted, so its deletion is missing from the Deleted count. For
                        ' example, one such row plus one "local file deleted" row give 2 to be
                        ' deleted and 1 deleted. Both Write calls are identical; this branch only
                        ' decides the delete total.
                        If llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("and delete") >= 0 Then
                            swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                            iserverdelete += 1
                        Else
                            swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                        End If
                        ' A successful transfer counts once as to be copied and once as copied.
                        iCopiedCount += 1
                        iserverupload += 1
                    ElseIf llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("remote file deleted") >= 0 And iFolderType = ACTION_SERVER_DOWNLOAD Or (llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("operation delete") >= 0 And llistview.Items.Item(iRow).SubItems(0).Text.ToLower.StartsWith("/") And iFolderType = ACTION_SERVER_DOWNLOAD) Then

                        ' VB's And binds tighter than Or, so this branch takes either "remote file
                        ' deleted" in pass 1 or "operation delete" on a "/" path in pass 1. Each
                        ' such row counts as both to be deleted and deleted.
                        swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                        iserverdelete += 1
                        llLocalDeleted += 1
                    ElseIf llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("local file deleted") >= 0 And iFolderType = ACTION_SERVER_UPLOAD Or (llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("operation delete") >= 0 And Not llistview.Items.Item(iRow).SubItems(0).Text.ToLower.StartsWith("/") And iFolderType = ACTION_SERVER_UPLOAD) Then

                        ' Local counterpart: "local file deleted", or "operation delete" on a name
                        ' not starting with "/", both in pass 0.
                        swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                        iserverdelete += 1
                        llLocalDeleted += 1

                    ElseIf llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("download") >= 0 And iFolderType = ACTION_SERVER_DOWNLOAD Then
                        ' Downloads in the remote pass are handled like uploads in the local pass,
                        ' including the extra delete count for "and delete".
                        If llistview.Items.Item(iRow).SubItems(1).Text.ToLower.IndexOf("and delete") >= 0 Then
                            swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                            iserverdelete += 1
                        Else
                            swSynchFile.Write(sRowHtml.Replace("@filename", llistview.Items.Item(iRow).Text).Replace("@action", llistview.Items.Item(iRow).SubItems(1).Text))
                        End If
                        iCopiedCount += 1
                        iserverupload += 1
                    End If
                End If
            Next
            ' Written after every pass, whether or not that pass wrote a header. Without a header
            ' it closes the table that was already open, which on pass 0 is the detail table.
            sTmpHtml = "</table>" & vbCrLf
            swSynchFile.Write(sTmpHtml)
            iFolderType = iFolderType + 1
        Loop While iFolderType <= 1
        ' The totals table starts after a line break.
        swSynchFile.Write("<br>")
        sTmpHtml = vbCrLf + vbCrLf + "<table border=" & Chr(34) & "1" & Chr(34) & " cellpadding=" & Chr(34) & "1" & Chr(34) & _
" cellspacing=" & Chr(34) & "0" & Chr(34) & " style=" & Chr(34) & "border-collapse: collapse" & Chr(34) & " bordercolor=" & Chr(34) & "#C0C0C0" & Chr(34) & " width=" & Chr(34) + "100%" & Chr(34) & " bordercolorlight=" & Chr(34) & "#C0C0C0" & Chr(34) & " bordercolordark=" & Chr(34) & "#C0C0C0" & Chr(34) & ">" + vbCrLf
        swSynchFile.Write(sTmpHtml)
        ' Two-column totals row for tabs that are not synchronize tabs; synchronize tabs replace
        ' it just below with a four-column row.
        sTmpHtml = "	<tr>" & vbCrLf & _
    "		<td width=" & Chr(34) & "25%" & Chr(34) & " bgcolor=" & Chr(34) & "#e0e0e0" & Chr(34) & "><b>@tagname</b></td>" & vbCrLf & _
    "		<td width=" & Chr(34) & "75%" & Chr(34) & ">@tagparam</td>" & vbCrLf & _
    "	</tr>" & vbCrLf
        If Me._filler.SelectedTab.Title.ToLower.IndexOf("synchronize") <> -1 Then
            ' Four cells: heading, planned count, label, done count. With iserverupload 5 and
            ' iCopiedCount 5 the row reads "Total Files to be Copied | 5 | Copied | 5". The
            ' Integer arguments to Replace are converted to String implicitly.
            sTmpHtml = "<tr>" & vbCrLf & "<td width=" & Chr(34) & "26%" & Chr(34) & " bgColor=" & Chr(34) & "#e0e0e0" & Chr(34) & "><b>@heading</b></td>" & vbCrLf & "<td width=" & Chr(34) & "30%" & Chr(34) & ">@tagname</td>" & vbCrLf & "<td width=" & Chr(34) & "18%" & Chr(34) & " bgcolor=" & Chr(34) & "#E0E0E0" & Chr(34) & "><b>@result</b></td>" & vbCrLf & "<td width=" & Chr(34) & "23%" & Chr(34) & ">@copied</td>" + vbTab + "</tr>"
            ' A totals row is written only when its planned count is positive. With nothing to
            ' copy and nothing to delete the totals table stays empty.
            If iserverupload > 0 Then
                swSynchFile.Write(sTmpHtml.Replace("@heading", "Total Files to be Copied").Replace("@tagname", iserverupload).Replace("@copied", iCopiedCount).Replace("@result", "Copied"))
            End If
            If iserverdelete > 0 Then
                swSynchFile.Write(sTmpHtml.Replace("@heading", "Total Files to be Deleted").Replace("@tagname", iserverdelete).Replace("@copied", llLocalDeleted).Replace("@result", "Deleted"))
            End If
        Else
            ' Other tabs, including preview, show only the planned counts, without any done
            ' counts.
            If iserverupload > 0 Then
                swSynchFile.Write(sTmpHtml.Replace("@tagname", "Total Files to be copied").Replace("@tagparam", iserverupload))
            End If
            If iserverdelete > 0 Then
                swSynchFile.Write(sTmpHtml.Replace("@tagname", "Total Files to be Deleted").Replace("@tagparam", iserverdelete))
            End If
        End If
        swSynchFile.Write("</table>" + vbCrLf)
        swSynchFile.Write("</body >" + vbCrLf + "</html>")
        ' Close flushes the buffered writer and releases the file.
        swSynchFile.Close()

    End Function
#End Region
    ''' <summary>
    ''' Sets the Stop commands from the profile tree selection. They are enabled only when the
    ''' selected node is a child of the second root node and the arUdtSynch entry for that profile
    ''' has a thread that is alive and in state exactly Running.
    ''' </summary>
    Public Function ChangeStopEnablityForTransfer()
        Try
            ' Selecting the second root node itself disables only the toolbar button, leaving the
            ' menu item as it was. This needs the tree to have at least two root nodes.
            If Me.trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Then
                Me.tbStop.Enabled = False
            End If
            If Not Me.trvProfiles.SelectedNode Is Nothing Then
                If Me.trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
                    If Not arUdtSynch Is Nothing Then
                        For count As Integer = 0 To arUdtSynch.Length - 1
                            ' arUdtSynch stores internal profile names while the tree shows
                            ' descriptions. Each name is therefore converted before this
                            ' case-sensitive comparison.
                            If String.Compare(GetProfileDescForName(arUdtSynch(count).szSynchProfile), _
                            Me.trvProfiles.SelectedNode.Text) = 0 Then
                                Dim thState As System.Threading.ThreadState
                                ' A matching entry without a thread is skipped, and the search
                                ' goes on.
                                If Not arUdtSynch(count).threadSynch Is Nothing Then
                                    thState = arUdtSynch(count).threadSynch.ThreadState
                                    ' ThreadState is a set of flags and Running is zero, so
                                    ' equality holds only when no other flag is set. A thread that
                                    ' is sleeping or blocked reports WaitSleepJoin and leaves Stop
                                    ' disabled.
                                    If thState = System.Threading.ThreadState.Running And _
                                    arUdtSynch(count).threadSynch.IsAlive Then
                                        EnableStop(True)
                                        Exit For
                                    Else
                                        EnableStop(False)
                                        Exit For
                                    End If
                                End If
                            Else
                                ' Each non-matching entry disables Stop, but a later matching
                                ' entry with a thread overrides that and ends the loop. Without
                                ' any match Stop ends up disabled.
                                EnableStop(False)
                            End If
                        Next
                    Else
                        EnableStop(False)
                        Exit Function
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are reported through the modal frmSendError dialog with the form and routine
            ' names, message, stack trace and source, and Errn set to -1. Every Catch in this file
            ' follows this pattern.
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "ChangeStopEnablityForTransfer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frm.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Disables Stop on any tab whose lowercased, trimmed title lacks "overview"; on an overview
    ''' tab the current state is kept.
    ''' </summary>
    Public Function ChangeStopEnablityForScheduledTransfer()
        Try
            If Me._filler.SelectedTab.Title.ToLower.Trim.IndexOf("overview") = -1 Then
                EnableStop(False)
            End If
        Catch ex As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "ChangeStopEnablityForScheduledTransfer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frm.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Only selecting the first root node of the schedules tree disables Stop; any other selection
    ''' leaves it as it is.
    ''' </summary>
    Private Sub trvSchedules_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvSchedules.AfterSelect
        If trvSchedules.SelectedNode Is trvSchedules.Nodes(0) Then
            EnableStop(False)
        End If

    End Sub
    ''' <summary>
    ''' Keeps the toolbar Stop button and the Stop menu item in step. Every Stop change in this file
    ''' goes through here, except the root-node case in ChangeStopEnablityForTransfer.
    ''' </summary>
    Public Function EnableStop(ByVal mode As Boolean)
        If mode Then
            Me.tbStop.Enabled = True
            Me.mnuFileProfActionsStop.Enabled = True
        Else
            Me.tbStop.Enabled = False
            Me.mnuFileProfActionsStop.Enabled = False
        End If
    End Function
    ''' <summary>
    ''' Raised by objMainSynchThread when a scan ends. It passes that profile's results to
    ''' SetSharedDataForSynch: the download file table, the download and upload totals, the files to
    ''' replace on each side and the files to delete locally and remotely. After that, the Get…
    ''' methods below return them.
    ''' </summary>
    Public Sub objmainthread_eScanningCompleted(ByVal szProfileName As String, ByVal m_hsDownloadFile As Hashtable, ByVal iTDownload As Long, ByVal iTUpload As Long, ByVal arLstReplaceUpload As ArrayList, ByVal arLstReplaceDownload As ArrayList, ByVal m_arrDeleteLocal As System.Collections.ArrayList, ByVal m_arrDeleteRemote As System.Collections.ArrayList) Handles objMainSynchThread.eScanningCompleted
        Try
            SetSharedDataForSynch(szProfileName, m_hsDownloadFile, iTDownload, iTUpload, arLstReplaceUpload, arLstReplaceDownload, m_arrDeleteLocal, m_arrDeleteRemote)
            If _filler.SelectedTab.Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 Then
                Dim sProfile As String
                sProfile = _filler.SelectedTab.Title.Substring(0, _filler.SelectedTab.Title.IndexOf(" ["))
                sProfile = GetProfileNameForDesc(sProfile)
            End If
        Catch ex As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "objmainthread_eScanningCompleted"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frm.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Stores the scan results on the profile's synch controls object. A profile without controls
    ''' (index -1) drops the data and shows no message.
    ''' </summary>
    Private Function SetSharedDataForSynch(ByVal szprofilename As String, ByVal m_hsDownloadFile As Hashtable, _
    ByVal iTDownload As Long, _
    ByVal iTUpload As Long, _
    ByVal arLstReplaceUpload As ArrayList, _
    ByVal arLstReplaceDownload As ArrayList, _
    ByVal m_arrDeleteLocal As ArrayList, _
    ByVal m_arrDeleteRemote As ArrayList)
        Try
            Dim iProfileIndex As Integer
            Dim lUdtSynchControls As udtSynchControls
            iProfileIndex = getProfileControlsIndex(szprofilename)
            If iProfileIndex <> -1 Then
                lUdtSynchControls = arSynchControls(iProfileIndex).InitializeSharedData(m_hsDownloadFile, _
                iTDownload, iTUpload, arLstReplaceUpload, arLstReplaceDownload, m_arrDeleteLocal, m_arrDeleteRemote)
            End If
        Catch ex As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "SetSharedDataForSynch"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frm.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Returns the download file table stored by the last scan for szprofile, an internal profile
    ''' name, or Nothing when the profile has no synch controls. After a reported exception it also
    ''' returns Nothing, because the return value was never assigned.
    ''' </summary>
    Public Function GetHashofDownloadFile(ByVal szprofile As String) As Hashtable
        Try
            Dim iProfileIndex As Integer

            Dim lUdtSynchControls As udtSynchControls
            iProfileIndex = getProfileControlsIndex(szprofile)
            If iProfileIndex <> -1 Then
                GetHashofDownloadFile = arSynchControls(iProfileIndex).GetHashofDownloadFile
            Else
                GetHashofDownloadFile = Nothing
            End If
        Catch ex As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "GetHashofDownloadFile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frm.ShowDialog()
        End Try

    End Function
    ''' <summary>
    ''' Returns 0 for a profile without synch controls, and also after a reported exception, since
    ''' an unassigned Long return value is 0.
    ''' </summary>
    Public Function GetTotalDownloadSize(ByVal szprofile As String) As Long

        Try
            Dim iProfileIndex As Integer

            Dim lUdtSynchControls As udtSynchControls
            iProfileIndex = getProfileControlsIndex(szprofile)
            If iProfileIndex <> -1 Then
                GetTotalDownloadSize = arSynchControls(iProfileIndex).GetTotalDownloadSize
            Else
                GetTotalDownloadSize = 0
            End If
        Catch ex As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "GetTotalDownloadSize"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frm.ShowDialog()
        End Try

    End Function
    ''' <summary>
    ''' Works like GetTotalDownloadSize but reads the upload total, with the same 0 results for an
    ''' unknown profile or an exception.
    ''' </summary>
    Public Function GetTotalUploadSize(ByVal szprofile As String) As Long

        Try
            Dim iProfileIndex As Integer

            Dim lUdtSynchControls As udtSynchControls
            iProfileIndex = getProfileControlsIndex(szprofile)
            If iProfileIndex <> -1 Then
                GetTotalUploadSize = arSynchControls(iProfileIndex).GetTotalUploadSize
            Else
                GetTotalUploadSize = 0
            End If
        Catch ex As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "GetTotalUploadSize"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frm.ShowDialog()
        End Try

    End Function
    ''' <summary>
    ''' Starts a synchronization of the profile with internal name szProfName. bIsSynchComplete
    ''' works as a re-entrancy guard: it is set on entry and cleared on every exit path, so a call
    ''' made while it is set returns at once without doing anything.
    ''' </summary>
    Public Function ContinueFileTransfer(ByVal szProfName As String)
        If Not bIsSynchComplete Then
            bIsSynchComplete = True
            Dim [iF] As Integer
            ' When IsNextOperationAllowed refuses, RegDoReg is queried with RC_CHECKONLY. Any
            ' result other than DR_REGISTERED ends the call with no message, while DR_REGISTERED
            ' shows msgWarnLimitExceeded; in both cases nothing starts.
            If Not ModuleMain.IsNextOperationAllowed() Then
                Dim tmpReg As moduleReg.RegCmd
                Dim line As Integer = 0
                tmpReg = moduleReg.RegCmd.RC_CHECKONLY

                If moduleReg.RegDoReg(line, tmpReg) <> moduleReg.RegStatus.DR_REGISTERED Then
                    bIsSynchComplete = False
                    Exit Function
                Else
                    ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.msgWarnLimitExceeded, CStr(10).Trim(), Me)
                    bIsSynchComplete = False
                    Exit Function
                End If
            End If

            Dim szprofilename As String = szProfName
            ' From here on oSynchMutex is held. Each exit path below releases it and clears the
            ' guard flag.
            oSynchMutex.WaitOne()
            Me.Cursor = Cursors.WaitCursor
            ' A profile reported by checkConflictingProfile is not started; the user sees
            ' msgQueuedChangeTabs with the profile's description.
            If objMainSynchThread.checkConflictingProfile(szprofilename) = True Then
                Me.Cursor = Cursors.Arrow
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.msgQueuedChangeTabs, GetProfileDescForName(szprofilename), Me)
            Else
                ' checkSpecificEarlierFMTab returns the index of an existing tab for this
                ' description, or -1. That tab is selected before the question. Yes passes control
                ' to _filler_ClosePressed; No releases the mutex and abandons the start.
                [iF] = checkSpecificEarlierFMTab(GetProfileDescForName(szprofilename))
                If [iF] <> -1 Then
                    Me._filler.TabPages([iF]).Selected = True
                    Me.Cursor = Cursors.Arrow
                    If ShowMsgBox(AFM_Message.AFM_Messages.msgClosePrevTab, Me) = MsgBoxResult.Yes Then
                        _filler_ClosePressed(_filler, New System.EventArgs)
                    Else
                        oSynchMutex.ReleaseMutex()
                        bIsSynchComplete = False
                        Exit Function
                    End If
                End If
                'Check if any other Synchonize thread is active 
                Me.Cursor = Cursors.Arrow
                ' checkAnyEarlierSynchTab returns the index of the tab for this synchronization;
                ' -1 abandons the start.
                [iF] = checkAnyEarlierSynchTab(GetProfileDescForName(szprofilename), True)
                If [iF] = -1 Then
                    oSynchMutex.ReleaseMutex()
                    bIsSynchComplete = False
                    Exit Function
                End If
                Dim tbTab As Crownwood.Magic.Controls.TabPage = _filler.TabPages([iF])
                _filler.SelectedTab = tbTab
                Me.Cursor = Cursors.WaitCursor
                ' ReDim Preserve with an upper bound equal to the old length adds exactly one
                ' element. For example, length 2 becomes 3, and the new entry is index 2, which is
                ' Length - 1. ChangeStopEnablityForTransfer later searches this entry.
                If arUdtSynch Is Nothing Then
                    ReDim arUdtSynch(0)
                Else
                    ReDim Preserve arUdtSynch(arUdtSynch.Length)
                End If
                ' Processes pending window messages, such as the tab switch and the cursor change,
                ' before the long call below.
                Application.DoEvents()
                arUdtSynch(arUdtSynch.Length - 1).szSynchProfile = szprofilename
                AddToExplicitActivatedProfiles(szprofilename, Operations.OPER_SYN)
                iSynchProcess += 1
                ' The guard is cleared before objMainSynchThread.Main runs. While Main runs, only
                ' oSynchMutex, held until it returns, stands in the way of another start.
                bIsSynchComplete = False
                objMainSynchThread.Main(szprofilename, 1)
                Me.Cursor = Cursors.Arrow
            End If
            oSynchMutex.ReleaseMutex()
            bIsSynchComplete = False
        End If
    End Function
    ''' <summary>
    ''' Clears the queued actions of the profile whose description is szProfileName; the description
    ''' is converted to the internal name for the lookup and shown as is in the question. When the
    ''' queue has items the user is asked, and Yes saves the log through the Save Log menu handler
    ''' while the queue still holds its rows. The queue is cleared whatever the answer, and
    ''' DisplaySynchButton runs even when the queue was already empty.
    ''' </summary>
    Private Function ClearSynchQueue(ByVal szProfileName As String) As Integer
        Try
            Dim udtSynchControls As udtSynchControls
            Dim iProfileIndex As Integer
            iProfileIndex = getProfileControlsIndex(GetProfileNameForDesc(szProfileName))
            If iProfileIndex <> -1 Then
                udtSynchControls = arSynchControls(iProfileIndex).GetProfileSynchControls
                If udtSynchControls.m_olstSynchQueue.Items.Count > 0 Then
                    If ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.msgClearQueuedSynchronization, szProfileName, Me) = MsgBoxResult.Yes Then
                        mnuFileProfActionsSaveLog_Click(Me.mnuFileProfActionsSaveLog, New EventArgs)
                    End If
                    udtSynchControls.m_olstSynchQueue.Items.Clear()

                End If
                arSynchControls(iProfileIndex).DisplaySynchButton()
            End If
        Catch ex As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "ClearSynchQueue"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frm.ShowDialog()
        End Try
    End Function

End Class
End Namespace
