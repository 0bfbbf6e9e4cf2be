' Builds the HTML reports for a profile's automated transfer: one previews the queued actions, the
' other logs what the transfer did. It also exposes per-profile synchronization data and the limit
' and tab-close checks the main form uses. Both report writers resolve the profile from the
' selected tab or tree node and find its entry in arSynchControls through getProfileControlsIndex.
' They then walk the synch queue list view twice, first for local items and then for remote ones.
' GenerateTopRowForHtml writes each section header and returns the row template the writers fill
' per item, and IsTwoActionsSet tells the log writer which half of a combined action failed. The
' array getters and DisableStopButton share one pattern: find the profile's entry, delegate to it,
' and report any exception through frmSendError.
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports IxsaZo.FTPConvert
Imports System.Windows.Shell
Imports AutoFTPManager.Style
Imports System.threading
Imports AutoFTPManager.AFMProfileFunctions
Imports System.Security.Permissions


Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Preview Synch Section Code"

    ''' <summary>
    ''' Writes a preview report to szfilename listing what the queued transfer would do, with no
    ''' completion column. Nothing is written and the result is Nothing when the profile has no
    ''' entry in arSynchControls. The StreamWriter is opened with append set to False, so an earlier
    ''' report at the same path is replaced.
    ''' </summary>
    Private Function CreateSynchLogInHtmlForPreview(ByVal szfilename As String)

        Dim szProfileName As String
        ' When an automated-transfer tab is active, its title holds the profile description
        ' followed by " [", and the text before that marker is used. The title must contain " [",
        ' or Substring receives a length of -1 and throws. Otherwise the selected tree node
        ' supplies the description.
        If _filler.SelectedTab.Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 Then
            szProfileName = _filler.SelectedTab.Title.Substring(0, _filler.SelectedTab.Title.IndexOf(" ["))
            szProfileName = GetProfileNameForDesc(szProfileName)
        Else
            szProfileName = trvProfiles.SelectedNode.Text
            szProfileName = GetProfileNameForDesc(szProfileName)
        End If
        ' getProfileControlsIndex returns -1 for an unknown profile, and the check below leaves
        ' before the StreamWriter is created, so no partial report file appears.
        Dim iProfileEntry As Integer = getProfileControlsIndex(szProfileName)
        Dim udtSynchControl As udtSynchControls
        If iProfileEntry <> -1 Then
            udtSynchControl = arSynchControls(iProfileEntry).GetProfileSynchControls
        Else
            Exit Function
        End If

        Dim udtProfileDetail As udtProfileRec = ProfileRead(szProfileName)
        Dim szdata As String = HTML_TITLE
        Dim stmFileOut As New StreamWriter(szfilename, False)

        ' Only the title template is relabelled, turning "Automated Transfer" into "Preview Of
        ' Automated Transfer". The profile name shown comes from the tree node text even when the
        ' name was resolved from the tab title.
        szdata = szdata.Replace("@profilename", trvProfiles.SelectedNode.Text).Replace("Automated Transfer", "Preview Of Automated Transfer")
        stmFileOut.Write(szdata)
        ' HTML_PROFILE_DETAIL is one heading/value row reused four times. Replace returns a new
        ' string each time, so the template stays intact between writes.
        szdata = HTML_PROFILE_DETAIL
        ' The timestamp is formatted as month/day/year with a 12-hour clock and an AM/PM marker.
        stmFileOut.Write(szdata.Replace("@Heading", "Automated Transfer at").Replace("@parameter", Format(Now(), "MM/dd/yyyy hh:mm tt")))
        stmFileOut.Write(szdata.Replace("@Heading", "Profile Name").Replace("@parameter", trvProfiles.SelectedNode.Text))
        stmFileOut.Write(szdata.Replace("@Heading", "Local folder").Replace("@parameter", udtProfileDetail.m_sLocalFolder))
        stmFileOut.Write(szdata.Replace("@Heading", "Remote folder").Replace("@parameter", udtProfileDetail.m_sRemoteFolder))
        ' isHtmlStarted tracks whether the current pass has written its section header. The two
        ' counters keep accumulating across both passes and feed the summary table.
        Dim isHtmlStarted As Boolean = False
        Dim iTotalRowUploaded As Integer = 0
        Dim iTotalRowDeleted As Integer = 0
        ' index selects the pass. Pass 0 covers local items (path not starting with "/") that
        ' upload or delete locally. Pass 1 covers remote items (path starting with "/") that
        ' download or delete remotely.
        Dim index As Integer = 0
        Do
            ' Reset so that each pass writes its own header.
            isHtmlStarted = False
            For counter As Integer = 0 To udtSynchControl.m_olstSynchQueue.Items.Count - 1
                ' The header is written at the first item that belongs to this pass, so a pass
                ' with no matching item gets no header. Matching uses IndexOf on lowercased text,
                ' so "Upload and delete local file" qualifies through "upload" and through "delete
                ' local file".
                If index = 0 And isHtmlStarted = False Then
                    If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Upload".ToLower) >= 0 Or udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Delete local file".ToLower) >= 0 Then
                        ' A leading "/" marks a remote path; anything else is treated as local.
                        If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") = False Then
                            ' GenerateTopRowForHtml writes the header and returns the row template
                            ' whose @filename and @actionrule placeholders are filled for each
                            ' item below.
                            szdata = GenerateTopRowForHtml("Local Folder", stmFileOut, True)
                            isHtmlStarted = True
                        End If
                    End If

                ElseIf index = 1 And isHtmlStarted = False Then
                    If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Download".ToLower) >= 0 Or udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Delete remote file".ToLower) >= 0 Then
                        If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") Then
                            szdata = GenerateTopRowForHtml("Remote Folder", stmFileOut, True)
                            isHtmlStarted = True
                        End If
                    End If
                End If

                ' Replace never alters szdata, so the same template serves every item of the pass.
                Dim szData1 As String = szdata
                ' Upload rules are written in pass 0 without a path check, and the combined rule
                ' also counts as a pending deletion. Example: items ruled "Upload and delete local
                ' file", "Upload" and a remote "Delete remote file" end with iTotalRowUploaded 2
                ' and iTotalRowDeleted 2 after both passes.
                If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Upload".ToLower) >= 0 And index = 0 Then
                    If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Upload and delete local file".ToLower) >= 0 Then
                        stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text))
                        iTotalRowDeleted += 1
                    Else
                        stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text))
                    End If
                    ' Downloads add to this same counter, so it totals copies in either direction.
                    iTotalRowUploaded += 1
                ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Download".ToLower) >= 0 And index = 1 Then
                    If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Download and delete remote file".ToLower) >= 0 Then
                        stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text))
                        iTotalRowDeleted += 1
                    Else
                        stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text))
                    End If
                    iTotalRowUploaded += 1
                ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Delete remote file".ToLower) >= 0 And udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") And index = 1 Then
                    stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text))
                    iTotalRowDeleted += 1
                ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Delete local file".ToLower) >= 0 And udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") = False And index = 0 Then
                    stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text))
                    iTotalRowDeleted += 1
                End If
            Next

            ' Each pass closes a table here, whether or not it wrote a header.
            szdata = "</table>" & vbNewLine
            stmFileOut.Write(szdata)
            index += 1
        Loop Until index > 1
        ' After both passes, HTML_CLOSE_TABLE starts the summary section.
        stmFileOut.Write("<br>")
        szdata = HTML_CLOSE_TABLE
        stmFileOut.Write(szdata)

        ' Summary row template with @tagname and @tagparam. The Integer counts passed to Replace
        ' below are converted to text implicitly.
        szdata = vbTab & "<tr>" & vbNewLine & _
                            vbTab & vbTab & "<td width=""25%"" bgcolor=""#e0e0e0""><b>@tagname</b></td>" & vbNewLine & _
                            vbTab & vbTab & "<td width=""75%"">@tagparam</td>" & vbNewLine & _
                            vbTab & "</tr>" & vbNewLine
        ' A summary row appears only for a non-zero count, so a preview with nothing to delete
        ' shows only the copy total.
        If iTotalRowUploaded > 0 Then
            stmFileOut.Write(szdata.Replace("@tagname", "Total Files to be Copied").Replace("@tagparam", iTotalRowUploaded))
        End If
        If iTotalRowDeleted > 0 Then
            stmFileOut.Write(szdata.Replace("@tagname", "Total Files to be Deleted").Replace("@tagparam", iTotalRowDeleted))
        End If

        ' Closes the summary table and the document. Close flushes the writer and releases the
        ' file.
        stmFileOut.Write("</table>" & vbNewLine)
        stmFileOut.Write("</body >" & vbNewLine + "</html>")
        stmFileOut.Close()


    End Function


    ''' <summary>
    ''' Writes the section header for one side of a report and returns the per-item row template the
    ''' caller fills. The literal token szFolderType inside each header template is replaced with
    ''' the side's label. In preview mode it writes HTML_TOP_ROW_OF_TABLE and returns HTML_ROW_TAG.
    ''' In log mode it returns HTML_ROW_TAG_SYNCH and writes HTML_ROW_REMOTE only for a remote
    ''' header when bIsTableTagAdded says a local section was already started; otherwise it writes
    ''' HTML_TOP_ROW_OF_TABLE_SYNCH.
    ''' </summary>
    Private Function GenerateTopRowForHtml(ByVal szFolderType As String, ByRef objstreamwriter As System.IO.StreamWriter, ByVal bIsPreview As Boolean, Optional ByVal bIsTableTagAdded As Boolean = False) As String
        If bIsPreview Then
            objstreamwriter.Write(HTML_TOP_ROW_OF_TABLE.Replace("szFolderType", szFolderType))
            Return HTML_ROW_TAG
        Else
            ' The comparison is case-sensitive and exact, so the caller must pass "Remote Folder"
            ' exactly as written.
            If String.Compare(szFolderType, "Remote Folder") = 0 And bIsTableTagAdded Then
                objstreamwriter.Write(HTML_ROW_REMOTE.Replace("szFolderType", szFolderType))
                Return HTML_ROW_TAG_SYNCH
            Else
                objstreamwriter.Write(HTML_TOP_ROW_OF_TABLE_SYNCH.Replace("szFolderType", szFolderType))
                Return HTML_ROW_TAG_SYNCH
            End If

        End If
    End Function

    ''' <summary>
    ''' Writes the post-transfer log to szfilename. It uses the preview's header and two-pass
    ''' layout, adds a completion column taken from each item's status text (SubItems(3)), and ends
    ''' with a summary of planned against completed counts. It leaves without creating the file when
    ''' the profile has no entry.
    ''' </summary>
    Private Function CreateSynchLogInHtmlSynch(ByVal szfilename As String)
        Dim szProfileName As String
        If _filler.SelectedTab.Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 Then
            szProfileName = _filler.SelectedTab.Title.Substring(0, _filler.SelectedTab.Title.IndexOf(" ["))
            szProfileName = GetProfileNameForDesc(szProfileName)
        Else
            szProfileName = trvProfiles.SelectedNode.Text
            szProfileName = GetProfileNameForDesc(szProfileName)
        End If
        Dim iProfileEntry As Integer = getProfileControlsIndex(szProfileName)
        Dim udtSynchControl As udtSynchControls
        If iProfileEntry <> -1 Then
            udtSynchControl = arSynchControls(iProfileEntry).GetProfileSynchControls
        Else
            Exit Function
        End If

        Dim udtProfileDetail As udtProfileRec = ProfileRead(szProfileName)

        Dim szdata As String = HTML_TITLE
        Dim stmFileOut As New StreamWriter(szfilename, False)

        ' Unlike the preview, the title template keeps its wording.
        szdata = szdata.Replace("@profilename", trvProfiles.SelectedNode.Text)
        stmFileOut.Write(szdata)
        szdata = HTML_PROFILE_DETAIL
        stmFileOut.Write(szdata.Replace("@Heading", "Automated Transfer at").Replace("@parameter", Format(Now(), "MM/dd/yyyy hh:mm tt")))
        stmFileOut.Write(szdata.Replace("@Heading", "Profile Name").Replace("@parameter", trvProfiles.SelectedNode.Text))
        stmFileOut.Write(szdata.Replace("@Heading", "Local folder").Replace("@parameter", udtProfileDetail.m_sLocalFolder))
        stmFileOut.Write(szdata.Replace("@Heading", "Remote folder").Replace("@parameter", udtProfileDetail.m_sRemoteFolder))
        ' isAtleastOneRowAdded survives across passes, so the remote header can tell whether a
        ' local section was already written.
        Dim isHtmlStartedSynch As Boolean = False
        Dim isAtleastOneRowAdded As Boolean = False

        ' iTotalUploaded counts planned copies and iTotalRowUploaded completed copies, in both
        ' directions. iTotalRowDeleted counts planned deletions and iTotalDeleted completed ones.
        Dim iTotalRowUploaded As Integer = 0
        Dim iTotalRowDeleted As Integer = 0
        Dim iTotalUploaded As Integer = 0
        Dim iTotalDeleted As Integer = 0
        Dim index As Integer = 0
        Do
            isHtmlStartedSynch = False
            For counter As Integer = 0 To udtSynchControl.m_olstSynchQueue.Items.Count - 1
                ' Items with a blank rule column are skipped entirely: no header, row or count.
                If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.Trim <> "" Then

                    If index = 0 And isHtmlStartedSynch = False Then
                        If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Upload".ToLower) >= 0 Or udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Delete local file".ToLower) >= 0 Then
                            If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") = False Then
                                szdata = GenerateTopRowForHtml("Local Folder", stmFileOut, False)
                                isHtmlStartedSynch = True


                                ' Set only by the local header, and later passed to
                                ' GenerateTopRowForHtml for the remote one.
                                isAtleastOneRowAdded = True
                            End If
                        End If

                    ElseIf index = 1 And isHtmlStartedSynch = False Then
                        If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Download".ToLower) >= 0 Or udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Delete remote file".ToLower) >= 0 Then
                            If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") Then
                                szdata = GenerateTopRowForHtml("Remote Folder", stmFileOut, False, isAtleastOneRowAdded)
                                isHtmlStartedSynch = True

                            End If
                        End If
                    End If

                    Dim szData1 As String = szdata
                    ' An error status wraps the placeholder itself in red font markup. Because
                    ' @actioncompleted stays inside the markup, the Replace that follows fills in
                    ' the status text in red.
                    If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("error") >= 0 Then
                        szData1 = szData1.Replace("@actioncompleted", "<font color=""#FF0000"">@actioncompleted </font>")
                    End If
                    ' Error statuses are sorted by the words in the status text, not the rule. An
                    ' error text matching none of the branches below produces no row and no count.
                    If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("error") >= 0 Then
                        ' Upload or download is detected in the status text, and the pass index
                        ' picks the side.
                        If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Upload".ToLower) >= 0 And index = 0 Then
                            Dim iActionInError As Integer = -1
                            ' Because the status contains "error" here, a combined rule yields 1
                            ' or 2 and a single rule yields -1. Result -1 adds one planned copy.
                            ' Result 1 (status begins with the error) adds a planned copy and a
                            ' planned deletion. Result 2 adds both planned counts plus one
                            ' completed copy. Example: "Upload and delete local file" with status
                            ' "Upload completed. Error ..." gives 2.
                            iActionInError = IsTwoActionsSet(udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text, udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text)
                            stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text))
                            If iActionInError = -1 Then
                                iTotalUploaded += 1
                            ElseIf iActionInError = 1 Then
                                iTotalUploaded += 1
                                iTotalRowDeleted += 1
                            ElseIf iActionInError = 2 Then
                                iTotalUploaded += 1
                                iTotalRowDeleted += 1
                                iTotalRowUploaded += 1
                            End If
                        ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Download".ToLower) >= 0 And index = 1 Then
                            Dim iActionInError As Integer = -1
                            iActionInError = IsTwoActionsSet(udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text, udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text)
                            stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text))
                            If iActionInError = -1 Then
                                ' Downloads feed the same copy counters as uploads.
                                iTotalUploaded += 1
                            ElseIf iActionInError = 1 Then
                                iTotalUploaded += 1
                                iTotalRowDeleted += 1
                            ElseIf iActionInError = 2 Then
                                iTotalUploaded += 1
                                iTotalRowDeleted += 1
                                iTotalRowUploaded += 1
                            End If
                        ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Error in local deletion. Reason : ".ToLower) >= 0 And index = 0 Then
                            stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text))

                            iTotalRowDeleted += 1
                        ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Error in remote deletion. Reason : ".ToLower) >= 0 And index = 1 Then
                            stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text))

                            iTotalRowDeleted += 1
                        End If
                    ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Upload completed".ToLower) >= 0 And index = 0 Then
                        If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Local file deleted".ToLower) >= 0 Then
                            iTotalRowDeleted += 1
                            iTotalDeleted += 1
                        End If
                        stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text))
                        iTotalUploaded += 1
                        iTotalRowUploaded += 1
                    ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Download completed".ToLower) >= 0 And index = 1 Then
                        If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Remote file deleted".ToLower) >= 0 Then
                            iTotalRowDeleted += 1
                            iTotalDeleted += 1
                        End If
                        stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text))
                        iTotalUploaded += 1
                        iTotalRowUploaded += 1
                    ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Remote file deleted".ToLower) >= 0 And udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") And index = 1 Then
                        stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text))

                        iTotalRowDeleted += 1
                        iTotalDeleted += 1
                    ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.ToLower.IndexOf("Local file deleted".ToLower) >= 0 And udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") = False And index = 0 Then
                        stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text))

                        iTotalRowDeleted += 1
                        iTotalDeleted += 1
                    ElseIf String.Compare(udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(3).Text.Trim, "") = 0 Then
                        If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Upload".ToLower) >= 0 And index = 0 Then
                            If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Upload and delete local file".ToLower) >= 0 Then
                                stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", ""))

                                iTotalRowDeleted += 1
                            Else
                                stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", ""))
                            End If
                            iTotalUploaded += 1
                        ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Download".ToLower) >= 0 And index = 1 Then
                            If udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Download and delete remote file".ToLower) >= 0 Then
                                stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", ""))

                                iTotalRowDeleted += 1
                            Else
                                stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", ""))
                            End If
                            iTotalUploaded += 1
                        ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Delete remote file".ToLower) >= 0 And udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") And index = 1 Then
                            stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", ""))

                            iTotalRowDeleted += 1
                        ElseIf udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text.ToLower.IndexOf("Delete local file".ToLower) >= 0 And udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(0).Text.ToLower.StartsWith("/") = False And index = 0 Then
                            stmFileOut.Write(szData1.Replace("@filename", udtSynchControl.m_olstSynchQueue.Items(counter).Text).Replace("@actionrule", udtSynchControl.m_olstSynchQueue.Items(counter).SubItems(2).Text).Replace("@actioncompleted", ""))

                            iTotalRowDeleted += 1
                        End If
                    End If
                End If


            Next
            index += 1
        Loop Until index > 1
        ' A single table close is written after both passes, whereas the preview closes one after
        ' each pass.
        szdata = "</table>" & vbNewLine
        stmFileOut.Write(szdata)
        stmFileOut.Write("<br>")
        szdata = HTML_CLOSE_TABLE
        stmFileOut.Write(szdata)
        ' Four-cell summary row: heading, planned count, result label and completed count.
        szdata = "<tr>" & vbNewLine & _
                            "<td width=""26%"" bgColor=""#e0e0e0""><b>@heading</b></td>" & vbNewLine & _
                            "<td width=""18%"">@tagname</td>" & vbNewLine & _
                            "<td width=""24%"" bgcolor=""#E0E0E0""><b>@result</b></td>" & vbNewLine & _
                            "<td width=""32%"">@copied</td>" & _
                            vbTab & "</tr>"
        ' Example: two queued uploads where one shows "Upload completed" and the other has a blank
        ' status give a planned count of 2 and Copied 1.
        If iTotalUploaded > 0 Then
            stmFileOut.Write(szdata.Replace("@heading", "Total Files to be Copied").Replace("@tagname", iTotalUploaded).Replace("@copied", iTotalRowUploaded).Replace("@result", "Copied"))
        End If
        ' The deletion row depends on planned deletions, so it appears even when none completed.
        If iTotalRowDeleted > 0 Then
            stmFileOut.Write(szdata.Replace("@heading", "Total Files to be Deleted").Replace("@tagname", iTotalRowDeleted).Replace("@copied", iTotalDeleted).Replace("@result", "Deleted"))
        End If

        stmFileOut.Write("</table>" & vbNewLine)
        stmFileOut.Write("</body >" & vbNewLine + "</html>")
        stmFileOut.Close()

    End Function
    ''' <summary>
    ''' Classifies an item's outcome by where the error text sits. Only the two combined rules,
    ''' compared case-insensitively against the whole rule text, can yield 1 (status begins with
    ''' "error") or 2 (error appears later). A combined rule with no error in its status returns
    ''' Nothing, and any other rule returns -1.
    ''' </summary>
    Private Function IsTwoActionsSet(ByVal szAction As String, ByVal szActionTaken As String)
        If String.Compare(szAction.ToLower, "Upload and delete local file".ToLower) = 0 Or String.Compare(szAction.ToLower, "Download and delete remote file".ToLower) = 0 Then
            If szActionTaken.ToLower.StartsWith("error") Then
                Return 1
            ElseIf szActionTaken.ToLower.IndexOf("error") >= 0 Then
                Return 2
            Else
            End If
            Return Nothing
        End If
        Return -1

    End Function

#End Region

#Region "Replace Upload Array"
    ''' <summary>
    ''' Returns the replace-upload list held by the profile's entry in arSynchControls, or Nothing
    ''' when the profile has no entry. On an exception the details go to a modal frmSendError, and
    ''' the function ends with Nothing.
    ''' </summary>
    Public Function GetReplaceUploadArray(ByVal szprofile As String) As ArrayList
        Try
            Dim iProfileEntry As Integer = getProfileControlsIndex(szprofile)


            Dim udtSynchControl As udtSynchControls
            Dim tmp_ReplaceUploadArray As ArrayList
            If iProfileEntry <> -1 Then
                tmp_ReplaceUploadArray = arSynchControls(iProfileEntry).GetReplaceUploadArray
                Return tmp_ReplaceUploadArray
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim Ofrmmsgb As New frmSendError
            With Ofrmmsgb
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "GetReplaceUploadArray"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Ofrmmsgb.ShowDialog()
        End Try
    End Function

#End Region

#Region "Replace Download Array"
    ''' <summary>
    ''' Same lookup and error reporting as GetReplaceUploadArray, returning the entry's
    ''' replace-download list.
    ''' </summary>
    Public Function GetReplaceDownloadArray(ByVal szprofile As String) As ArrayList
        Try
            Dim iProfileEntry As Integer = getProfileControlsIndex(szprofile)

            Dim udtSynchControl As udtSynchControls
            Dim tmp_Replacedownloadarray As ArrayList
            If iProfileEntry <> -1 Then
                tmp_Replacedownloadarray = arSynchControls(iProfileEntry).GetReplaceDownloadArray
                Return tmp_Replacedownloadarray
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim Ofrmmsgb As New frmSendError
            With Ofrmmsgb
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "GetReplaceDownloadArray"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Ofrmmsgb.ShowDialog()
        End Try
    End Function

#End Region

#Region "Get Dir list from Local and remote folder"
    ''' <summary>
    ''' Returns the entry's list of local folders to delete, or Nothing for an unknown profile or
    ''' after an error report.
    ''' </summary>
    Public Function GetDeleteFolderListForLocal(ByVal szprofile As String) As ArrayList
        Try
            Dim iProfileEntry As Integer = getProfileControlsIndex(szprofile)
            Dim udtSynchControl As udtSynchControls
            Dim tmp_arFoldersToDeleteFromLocal As ArrayList
            If iProfileEntry <> -1 Then
                tmp_arFoldersToDeleteFromLocal = arSynchControls(iProfileEntry).GetDeleteFolderListForLocal
                Return tmp_arFoldersToDeleteFromLocal
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim Ofrmmsgb As New frmSendError
            With Ofrmmsgb
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "GetDeleteFolderListForLocal"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Ofrmmsgb.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Remote counterpart of GetDeleteFolderListForLocal, with the same lookup and error handling.
    ''' </summary>
    Public Function GetDeleteFolderListForRemote(ByVal szprofile As String) As ArrayList
        Try

            Dim iProfileEntry As Integer = getProfileControlsIndex(szprofile)

            Dim udtSynchControl As udtSynchControls
            Dim tmp_arFoldersToDeleteFromRemote As ArrayList
            If iProfileEntry <> -1 Then
                tmp_arFoldersToDeleteFromRemote = arSynchControls(iProfileEntry).GetDeleteFolderListForRemote
                Return tmp_arFoldersToDeleteFromRemote
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim Ofrmmsgb As New frmSendError
            With Ofrmmsgb
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "GetDeleteFolderListForRemote"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Ofrmmsgb.ShowDialog()
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Turns off the stop control of the profile's entry through EnableStop. It returns 0 when the
    ''' profile is unknown; in every other case, including after an error report, the result is
    ''' Nothing.
    ''' </summary>
    Public Function DisableStopButton(ByVal szprofile As String)
        Dim iProfileEntry As Integer

        Dim udtSynchControl As udtSynchControls
        Try
            iProfileEntry = getProfileControlsIndex(szprofile)
            If iProfileEntry <> -1 Then
                arSynchControls(iProfileEntry).EnableStop = False
            Else
                Return 0
            End If
        Catch ex As Exception
            Dim Ofrmmsgb As New frmSendError
            With Ofrmmsgb
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "DisableStopButton"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Ofrmmsgb.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Shows the modal profile-limit dialog, owned by g_oFrmMain, only when bDisplay is True; with
    ''' the default False nothing is displayed.
    ''' </summary>
    Public Function ShowLimitDialog(Optional ByVal bDisplay As Boolean = False)
        Try
            If bDisplay Then
                Dim frmBackUp As frmBackUpExceed
                frmBackUp = New frmBackUpExceed("ProfileLimit")
                frmBackUp.Owner = g_oFrmMain
                frmBackUp.ShowDialog()
            End If

        Catch ex As Exception
            Dim Ofrmmsgb As New frmSendError
            With Ofrmmsgb
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "DisableNewProfileMenu"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Ofrmmsgb.ShowDialog(Me)
        End Try
    End Function
    ''' <summary>
    ''' Queries RegDoReg in check-only mode, and only an unregistered result goes on to inspect the
    ''' tree selection. The originally selected node is put back on every path before returning.
    ''' </summary>
    Public Function CheckForLimit() As Boolean
        Dim selectedNode As TreeNode = trvProfiles.SelectedNode
        Dim iUserCode As Integer = 0
        Dim CmdWhat As RegCmd = RegCmd.RC_CHECKONLY
        Dim res As RegStatus = RegDoReg(iUserCode, CmdWhat)
        If res <> RegStatus.DR_REGISTERED Then
            If trvProfiles.SelectedNode IsNot Nothing Then
                ' Only a selection directly under the second root node (Nodes(1)) is examined. The
                ' result is True when that selection is not the root's first child, False when it
                ' is, and False for any other selection.
                If trvProfiles.SelectedNode IsNot trvProfiles.Nodes.Item(1) Then
                    If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes.Item(1) Then
                        If (String.Compare(trvProfiles.SelectedNode.Text, trvProfiles.Nodes.Item(1).Nodes.Item(0).Text) <> 0) Then
                            ShowLimitDialog()
                            trvProfiles.SelectedNode = selectedNode
                            Return True
                        Else
                            ShowLimitDialog()
                            trvProfiles.SelectedNode = selectedNode
                            Return False
                        End If
                    End If
                End If
            End If
        End If
        trvProfiles.SelectedNode = selectedNode
        Return False
    End Function
    Private Sub cmnSysTray_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnSysTray.Popup
        ' While the window is shown normally or maximized, the tray menu hides Restore and Exit;
        ' in any other state, such as minimized, it shows them.
        If Me.WindowState = FormWindowState.Maximized Or Me.WindowState = FormWindowState.Normal Then
            cmnSysTrayRestore.Visible = False
            cmnSysTrayExit.Visible = False
        Else
            cmnSysTrayRestore.Visible = True
            cmnSysTrayExit.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Decides whether work on the selected profile may continue once any tab open for it is dealt
    ''' with. Returns True when no such tab is open, or after the user agrees to close an idle
    ''' automated-transfer or file-manager tab. Returns False when a transfer is running or the user
    ''' declines.
    ''' </summary>
    Private Function IsSynchOrFileManagerClose() As Boolean
        Dim selectedNode As TreeNode = trvProfiles.SelectedNode
        ' iTabIndex is a shared field reset before the tab lookup. It is later assigned to
        ' _filler.SelectedIndex so that the close handler acts on that tab.
        iTabIndex = -1
        If IsProfileTabOpen(trvProfiles.SelectedNode.Text) Then
            Dim szCaption As String = GetCaptionOfProfilefileTab(trvProfiles.SelectedNode.Text)
            If String.Compare(szCaption.ToLower, "Automated Transfer".ToLower) = 0 Then
                ' A running synchronization for this profile blocks the close and only shows a
                ' message.
                If oThreading.IsConflicting(GetProfileNameForDesc(trvProfiles.SelectedNode.Text)) Then

                    ShowMsgBox(AFM_Message.AFM_Messages.SYNCH_CURRENTLY_ACTIVE, Me)
                    Return False
                Else
                    If ShowMsgBox(AFM_Message.AFM_Messages.PROFILE_IN_SYNCH_MODE_CLOSE, Me) = MsgBoxResult.No Then
                        Return False
                    Else
                        _filler.SelectedIndex = iTabIndex
                        ' The close handler is called directly with placeholder sender and event
                        ' arguments, after which the original tree selection is restored.
                        _filler_ClosePressed(New Object(), New EventArgs())
                        trvProfiles.SelectedNode = selectedNode
                        Return True
                    End If
                End If
            ElseIf String.Compare(szCaption.ToLower, "file manager") = 0 Then
                Dim oFMControls As cFMControls = GetFMOfProfile(trvProfiles.SelectedNode.Text)
                ' A file-manager tab can be closed only when no data transfer is running in it.
                If Not oFMControls.IsAnyDataTransferOn() Then
                    If ShowMsgBox(AFM_Message.AFM_Messages.PROFILE_IN_FILEMANAGER_MODE_CLOSE, Me) = MsgBoxResult.No Then
                        Return False
                    Else
                        _filler.SelectedIndex = iTabIndex
                        _filler_ClosePressed(New Object(), New EventArgs())
                        trvProfiles.SelectedNode = selectedNode
                        Return True
                    End If
                Else
                    ShowMsgBox(AFM_Message.AFM_Messages.SYNCH_CURRENTLY_ACTIVE, Me)
                    Return False
                End If
            End If
        End If
        ' Tabs with any other caption, or no open tab, let the caller proceed.
        Return True
    End Function

End Class
End Namespace
