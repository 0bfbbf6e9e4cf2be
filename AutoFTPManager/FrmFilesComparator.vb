' Compares the local folder of a stored FTP profile with its remote folder and lists the
' differences in three tabs: entries present on only one side (by name), files whose sizes differ,
' and files whose modification times differ. Load reads the profile and starts a worker thread
' that connects, lists the remote root and walks the local tree in step with the remote one, so
' the FTP current directory and objDir always describe the folder being examined. Remote-only
' folders found on the way are queued and walked afterwards. Rows are added through
' addItemToListView, which moves each call onto the window's thread. Once any list reaches
' COMPARE_LIMIT rows the walk stops early; a full run ends in afterEndOfProcess, which sorts the
' lists and unlocks the tabs.
Option Strict Off
Option Explicit On 
Imports System.Runtime.InteropServices
Imports AutoFTPManager.AFMProfileFunctions
Namespace AutoFTPManager
''' <summary>
''' The form holds all scan state in fields, so one instance runs one comparison for one profile.
''' </summary>
Public Class FrmFilesComparator

    ''' <summary>
    ''' szProf is the profile name; Load passes it to ProfileRead, so it must be set before the form
    ''' is shown.
    ''' </summary>
    Public Sub New(ByVal szProf As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.szProfile = szProf

    End Sub

#Region "Class Variables "
    ''' <summary>
    ''' Taken from Owner during Load.
    ''' </summary>
    Private frmMainwind As frmMain
    ''' <summary>
    ''' Profile record read in Load; it supplies the two root folders, the connection and proxy
    ''' settings and the time-zone handling used by connectToFTPSite.
    ''' </summary>
    Private objProfile As udtProfileRec
    ''' <summary>
    ''' Worker thread running ExamineLocalAndRemoteContents; the Cancel button, the abort link and
    ''' OnClosing abort it while it is alive.
    ''' </summary>
    Private m_threadCompare As System.Threading.Thread
    Private Const szLTitle As String = "Local Path : "
    Private Const szRTitle As String = "Remote Path : "
    ''' <summary>
    ''' Maps a lower-case file extension, dot included, to its image index in imlIcons, so all
    ''' remote files of one extension share one image.
    ''' </summary>
    Private m_hashTblImg As New Hashtable
    Private m_hDefIcon As Icon
    ''' <summary>
    ''' Stays -1 until a default icon has been added to imlIcons; after that, rows whose icon can't
    ''' be found reuse this index.
    ''' </summary>
    Private m_iDefIndex As Integer = -1
    ''' <summary>
    ''' When any of the name or date lists reaches this many rows, the walk stops, message 129 is
    ''' shown and the form closes.
    ''' </summary>
    Const COMPARE_LIMIT As Integer = 1001
    ''' <summary>
    ''' Compares local file times with the remote listing's date and time strings, using the time
    ''' bias set in connectToFTPSite.
    ''' </summary>
    Private oTime As clsTimeBiasDetector = New clsTimeBiasDetector
#End Region
#Region "FTP Variables "
    ''' <summary>
    ''' objDir holds the listing of the FTP current directory; every step that changes directory
    ''' relists right away so the two stay in step.
    ''' </summary>
    Private objFTP As CSocksFTPEngine
    Private objDir As cFTPDirList
    ''' <summary>
    ''' Remote paths are built by cutting the local root's length plus one separator off a local
    ''' full path and putting the remote root in front.
    ''' </summary>
    Private m_szLocalRootFolder As String
    Private m_szRemoteRootFolder As String
    Private szLocalFolderPath As String
    ''' <summary>
    ''' Remote paths, in forward-slash form, of local subfolders whose remote counterpart could not
    ''' be entered.
    ''' </summary>
    Private arLstRemoteDirsToCreate As New ArrayList
    Private arLstUploadFiles As New ArrayList
    Private arLstDownloadFiles As New ArrayList
    ''' <summary>
    ''' Full remote paths of remote folders with no local counterpart; once the local walk is done,
    ''' each one is entered and its whole contents go to lvRname.
    ''' </summary>
    Private arLstLocalDirsToCreate As New ArrayList
    Private szProfile As String
    Private szLocalFolder As String
    Private objUploadFileReader As IO.StreamReader
    Private objDownloadFileReader As IO.StreamReader
    Private trvRemote As TreeView
    Private m_szUploadFileAborted As String
#End Region
#Region "Compare List view Proc "
    ''' <summary>
    ''' Subclasses the LvLName window; every message it receives is raised as CallBackProc.
    ''' </summary>
    Private WithEvents lstProfileWndProc As clsLstProfile.SubClassing

#End Region
    ''' <summary>
    ''' Splits the name tab into two equal panes around the splitter and gives the name column two
    ''' thirds of a pane and the path column one third. With a 600-pixel tab and a 4-pixel splitter,
    ''' each pane is 298 wide, so the columns become 194 and 94 after the 5-pixel margin.
    ''' </summary>
    Private Sub ResizeName()
        ' Width is set before docking, so the left pane keeps this width and the right pane,
        ' docked to Fill, takes whatever is left.
        panLname.Width = TpageName.Width / 2 - splitName.Width / 2
        panLname.Dock = DockStyle.Left
        splitName.Dock = DockStyle.Left
        PanRname.Width = panLname.Width
        PanRname.Dock = DockStyle.Fill
        LvLName.Columns(0).Width = ((panLname.Width * 2) / 3) - 5
        LvLName.Columns(1).Width = ((panLname.Width) / 3) - 5
        lvRname.Columns(0).Width = ((panLname.Width * 2) / 3) - 5
        lvRname.Columns(1).Width = ((panLname.Width) / 3) - 5
    End Sub

    ''' <summary>
    ''' Same equal split as ResizeName, but the date lists get two equal columns, each half a pane
    ''' minus 5 pixels.
    ''' </summary>
    Private Sub ResizeDate()
        panLdate.Width = Tpagedate.Width / 2 - splitdate.Width / 2
        panLdate.Dock = DockStyle.Left
        splitdate.Dock = DockStyle.Left
        PanRDate.Width = panLdate.Width
        PanRDate.Dock = DockStyle.Fill
        lvLdate.Columns(0).Width = (panLdate.Width / 2) - 5
        lvLdate.Columns(1).Width = (panLdate.Width / 2) - 5
        lvRdate.Columns(0).Width = (PanRDate.Width / 2) - 5
        lvRdate.Columns(1).Width = (PanRDate.Width / 2) - 5
    End Sub

    ''' <summary>
    ''' Same equal split for the size tab, with two equal columns per list.
    ''' </summary>
    Private Sub ResizeSize()
        panLSize.Width = Tpagesize.Width / 2 - splitsize.Width / 2
        panLSize.Dock = DockStyle.Left
        splitsize.Dock = DockStyle.Left
        PanRSize.Width = panLSize.Width
        PanRSize.Dock = DockStyle.Fill
        lvLsize.Columns(0).Width = (panLSize.Width / 2) - 5
        lvLsize.Columns(1).Width = (panLSize.Width / 2) - 5
        lvRsize.Columns(0).Width = (PanRSize.Width / 2) - 5
        lvRsize.Columns(1).Width = (PanRSize.Width / 2) - 5
    End Sub

    ''' <summary>
    ''' Prepares the labels and image list, then starts the worker thread last, so the scan only
    ''' begins once the form is ready for its results.
    ''' </summary>
    Private Sub FrmFilesComparator_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim imgDir As Icon
        SetHelpString(Me, "StartingCompareFiles.htm")
        '----------------------------------------
        'SUB classing the listviews created at Runtime
        lstProfileWndProc = New clsLstProfile.SubClassing(LvLName.Handle)
        lstProfileWndProc.SubClass = True
        '----------------------------------------
        btnok.Text = "&Cancel"
        Label1.Text = "Examining remote contents..."
        ' Column 2 holds the hidden folder/file flag ("0" or "1") that addItemToListView writes
        ' and sortListview sorts on; the header callback keeps it at zero width.
        LvLName.Columns(2).Width = 0
        frmMainwind = Owner
        objProfile = ProfileRead(szProfile)
        m_hDefIcon = getDefaultIcon(False)

        ' The thread is created here but started only at the end of Load, after the labels and
        ' icons are in place.
        m_threadCompare = New System.Threading.Thread(AddressOf ExamineLocalAndRemoteContents)
        wrapLabel(lblLName, szLTitle & objProfile.m_sLocalFolder)
        wrapLabel(lblRName, szRTitle & objProfile.m_sRemoteFolder)
        lblLDate.Text = lblLName.Text
        lblLSize.Text = lblLName.Text
        lblRDate.Text = lblRName.Text
        lblRSize.Text = lblRName.Text
        ' Size and date tabs stay disabled until afterEndOfProcess, so partial results on them
        ' can't be browsed.
        Tpagesize.Enabled = False
        Tpagedate.Enabled = False
        btnok.Enabled = True
        ' This folder icon is meant to become image 0, the index addItemToListView gives every
        ' folder row.
        imgDir = getDirIcon(Application.UserAppDataPath, False)
        imlIcons.Images.Add(imgDir)
        Me.Text = "Compare Files : " & GetProfileDescForName(szProfile)
        Me.m_threadCompare.Name = "Compare Files For : " & szProfile
        Me.m_threadCompare.Start()

    End Sub

    ''' <summary>
    ''' Lays Label1 over the name tab page as a progress overlay; any layout error during resizing
    ''' is ignored.
    ''' </summary>
    Private Sub FrmFilesComparator_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try

            Label1.Top = TpageName.Top + 7
            Label1.Left = TpageName.Left + 5
            Label1.Width = TpageName.Width
            Label1.Height = TpageName.Height
            panLname.Width = TpageName.Width / 2

            panLdate.Width = panLname.Width


            panLSize.Width = panLname.Width

        Catch ex As Exception

        End Try

    End Sub

    Private Sub tpall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub tpname_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TpageName.Click
    End Sub

    Private Sub tpsize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tpagesize.Click
    End Sub

    Private Sub tpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tpagedate.Click
    End Sub

    ''' <summary>
    ''' Label1 stays visible until afterEndOfProcess hides it, so a close during the scan goes
    ''' through the abort link, which stops the worker and closes again.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Label1.Visible = True Then
            LnkLblAbort_LinkClicked(LnkLblAbort, New System.Windows.Forms.LinkLabelLinkClickedEventArgs(Nothing))
            Exit Sub
        Else
            If m_threadCompare.IsAlive Then
                btnok_Click(btnok, New EventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Abort raises ThreadAbortException in the worker, whose handlers call Close and return.
    ''' </summary>
    Private Sub LnkLblAbort_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkLblAbort.LinkClicked
        Me.m_threadCompare.Abort()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Worker-thread entry: checks the local root, connects, walks both trees, then walks the
    ''' remote-only folders. Every failure path closes the form, and afterEndOfProcess runs only
    ''' when nothing failed.
    ''' </summary>
    Public Sub ExamineLocalAndRemoteContents()
        Dim szLocalPath As String
        Dim szRemoteDir As String
        Dim szCurDir As String
        Dim nCount As Integer
        Try
            '---------------------------
            'If not localfolder exist then abort
            If IO.Directory.Exists(objProfile.m_sLocalFolder) = False Then
                ShowMsgBoxWithOneString(96, objProfile.m_sLocalFolder, Me)
                Close()
                Exit Sub
            End If
            '----------------------------
            Call beforeStartOfPorcess()
            Try
                Label1.Text = "Connecting to remote site..."
                connectToFTPSite()
            Catch ex As System.Threading.ThreadAbortException
                Debug.WriteLine("Exception caught at Connection Establishment in Synchronization")
                Close()
                Exit Sub
            Catch ex As FtpException
                ShowMsgBoxWithOneString(97, ex.Message, Me)
                Debug.WriteLine("Exception caught at Connection Establishment in Synchronization")
                Close()
                Exit Sub
            End Try
            Try
                ' Remembered so a failed listing can return the server to this directory.
                szCurDir = objFTP.GetFTPCurrentDirectory()

                Label1.Text = "Examining remote contents..." & vbCrLf & "Scanning: " & objFTP.GetFTPCurrentDirectory()
                ' With szLocalFolder still Nothing, the walk starts at the profile's local root.
                If szLocalFolder Is Nothing Then
                    szLocalPath = m_szLocalRootFolder
                Else
                End If
                ' connectToFTPSite has already entered the remote root, so an empty argument lists
                ' that folder and gives the walk its starting objDir.
                objDir = objFTP.GetDirectoryListing("")
            Catch ex As Exception
                objFTP.FTPChangeDirectory(szCurDir)
                objDir = objFTP.GetDirectoryListing("")
                Exit Sub
            End Try

            szLocalFolderPath = szLocalPath
            ' The True flag tells the walk that the FTP current directory matches szLocalPath, so
            ' remote entries can be compared.
            travreseLocalAndRemoteDirs(szLocalPath, True)
            ' The same cap the walk checks: hitting it means the lists are incomplete, so the run
            ' ends here instead of showing partial results.
            If LvLName.Items.Count >= COMPARE_LIMIT Or lvRname.Items.Count >= COMPARE_LIMIT _
                    Or lvLdate.Items.Count >= COMPARE_LIMIT Or lvRdate.Items.Count >= COMPARE_LIMIT Then
                ShowMsgBoxWithOneString(129, vbCrLf, Me)
                Me.Close()
                Exit Sub
            End If

            ' Each queued remote-only folder is entered by its full path and listed before
            ' getAllSubcontents adds everything under it to lvRname.
            For nCount = 0 To arLstLocalDirsToCreate.Count - 1
                objFTP.FTPChangeDirectory(CType(arLstLocalDirsToCreate.Item(nCount), String))
                objDir = objFTP.GetDirectoryListing("")
                Me.getAllSubcontents()
            Next
        Catch ex As System.Threading.ThreadAbortException
            Close()
            Exit Sub

        Catch ex As FtpException
            ShowMsgBoxWithOneString(97, ex.Message, Me)
            Close()
            Exit Sub
        Catch ex As Exception
            ' General I/O failures get the same message box as FTP errors; other unexpected errors
            ' go to the error-report dialog.
            If IsGenIOException(ex) Then
                ShowMsgBoxWithOneString(97, ex.Message, Me)
                Close()
                Exit Sub
            End If
            ' A ThreadAbortException is skipped here so an abort doesn't open the error-report
            ' dialog.
            If ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) = False Then
                Dim frmscBug As New frmSendError
                With frmscBug
                    .FormNameForBug = "FrmFilesComparator"
                    .SubroutineNameForBug = "ExamineLocalAndRemoteContents"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmscBug.ShowDialog()
            End If
            Close()
            Exit Sub
        End Try
        Call afterEndOfProcess()
    End Sub

    ''' <summary>
    ''' Recursively compares szLocalPath with the remote folder. When bDirExists is True, the FTP
    ''' current directory and objDir must describe the same folder on entry, and the normal path
    ''' ends by moving to the remote parent and relisting, so the caller's objDir again lists the
    ''' caller's folder. When it is False, there is no remote counterpart, the FTP side is never
    ''' touched, and everything below is listed as local-only.
    ''' </summary>
    Private Function travreseLocalAndRemoteDirs(ByVal szLocalPath As String, _
                                                    ByVal bDirExists As Boolean)

        Dim dirInfo As IO.DirectoryInfo
        Dim fileinfo As IO.FileInfo
        Dim szRemoteFile As String
        ' Once the cap is reached, every further recursion returns at once.
        If LvLName.Items.Count >= COMPARE_LIMIT Or lvRname.Items.Count >= COMPARE_LIMIT _
                Or lvLdate.Items.Count >= COMPARE_LIMIT Or lvRdate.Items.Count >= COMPARE_LIMIT Then
            Exit Function
        End If
        Dim objLocalDir As New IO.DirectoryInfo(szLocalPath)

        ' Scans the remote listing against this local folder first, which fills lvRname and the
        ' size and date lists for remote entries.
        If bDirExists = True Then
            addDirsToDownloadList(objDir, objLocalDir)
        End If
        ' Probes the folder for access; a folder that can't be read is skipped. When the folder is
        ' in step with the server, the remote side is moved back to the parent and listed again,
        ' so the caller's state still matches.
        Try
            objLocalDir.GetDirectories("*")
        Catch ex As UnauthorizedAccessException
            If bDirExists Then
                objFTP.SetFTPParentDirectory()
                objDir = objFTP.GetDirectoryListing("")
            End If
            Exit Function
        End Try
        ' Subfolders are handled before the files of this folder, so the file loop below sees
        ' objDir for this folder again after each recursive call restores it.
        For Each dirInfo In objLocalDir.GetDirectories("*")
            If bDirExists Then
                Try
                    ' Entering by the bare name works because the current directory is this
                    ' folder's remote counterpart.
                    objFTP.FTPChangeDirectory(dirInfo.Name)
                    Label1.Text = "Examining remote contents..." & vbCrLf & "Scanning: " & objFTP.GetFTPCurrentDirectory()
                    objDir = objFTP.GetDirectoryListing("")
                    Call travreseLocalAndRemoteDirs(dirInfo.FullName, True)
                Catch ex As FtpException
                    ' This error number is rethrown so it leaves the recursion and reaches the
                    ' FtpException handler of ExamineLocalAndRemoteContents, which ends the run.
                    If ex.m_nNumber = -2147220367 Then
                        'The keep alive may have failed. so we will come outside loop.FtpException will be
                        Throw ex
                    End If
                    ' For a local root C:\data, a remote root /pub and a folder C:\data\a\b, the
                    ' cut leaves "a\b", giving "/pub/a\b", which becomes "/pub/a/b" after the
                    ' replace.
                    szRemoteFile = m_szRemoteRootFolder & "/" & dirInfo.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                    szRemoteFile = szRemoteFile.Replace("\", "/")
                    arLstRemoteDirsToCreate.Add(szRemoteFile)
                    'Checking if directory exists or not in remote , if not then appending only 1 value in total.
                    Try
                        ' When the parent is a drive root such as "C:\", joining gives "C:\\x";
                        ' the replace turns it back into "C:\x".
                        Dim sLocalDir As String = dirInfo.Parent.FullName & "\" & dirInfo.Name
                        sLocalDir = sLocalDir.Replace("\\", "\")
                        Dim objDirInfo As New IO.DirectoryInfo(sLocalDir)
                        ' An empty local folder is not listed as local-only; any failure while
                        ' reading it also leaves it out.
                        If objDirInfo.GetDirectories.Length = 0 And objDirInfo.GetFiles.Length = 0 Then
                        Else
                            addItemToListView(LvLName, dirInfo.Name, dirInfo.Parent.FullName, True, 1)
                        End If
                    Catch ex1 As Exception
                    End Try
                    '--
                    'during first run every thing will be added
                    Call travreseLocalAndRemoteDirs(dirInfo.FullName, False)
                End Try
            Else
                Call travreseLocalAndRemoteDirs(dirInfo.FullName, False)
            End If
        Next dirInfo
        ' Files are compared only where the remote folder exists; objDir lists it again at this
        ' point.
        If bDirExists Then
            Dim nFTPObj As Integer
            Dim nCnt As Integer
            Dim szLocalFile As String
            For Each fileinfo In objLocalDir.GetFiles("*")
                ' Listing items are numbered from 1.
                For nFTPObj = 1 To objDir.Count
                    ' A local file is paired only with a remote file of exactly the same name; a
                    ' folder with that name doesn't count.
                    If fileinfo.Name = objDir.Item(nFTPObj).m_sFileName And objDir.Item(nFTPObj).m_bDirectory = False Then
                        If objDir.Item(nFTPObj).m_sFileName.ToLower = fileinfo.Name.ToLower Then
                            ' Sizes that differ put the local full path and the remote path into
                            ' the two size lists side by side.
                            If objDir.Item(nFTPObj).m_lSize <> fileinfo.Length Then
                                addItemToListView(lvLsize, fileinfo.FullName, Str(fileinfo.Length), False)
                                addItemToListView(lvRsize, objDir.Item(nFTPObj).m_sParentDir & "/" & objDir.Item(nFTPObj).m_sFileName, Str(objDir.Item(nFTPObj).m_lSize), False, , True)
                            End If

                            ' dateCompare returns True when the times differ; the local time is
                            ' shown through formatLocalDate and the remote one as the listing
                            ' gives it.
                            If dateCompare(objDir.Item(nFTPObj).m_sDate, objDir.Item(nFTPObj).m_sTime, fileinfo.FullName) Then
                                addItemToListView(lvLdate, fileinfo.FullName, formatLocalDate(fileinfo.FullName), False)
                                addItemToListView(lvRdate, objDir.Item(nFTPObj).m_sParentDir & "/" & objDir.Item(nFTPObj).m_sFileName, objDir.Item(nFTPObj).m_sDate & " " & objDir.Item(nFTPObj).m_sTime, False, , True)
                            End If
                            Exit For
                        End If

                    End If
                    ' A full date list stops the whole walk at this level without moving the
                    ' server back to the parent.
                    If lvLdate.Items.Count >= COMPARE_LIMIT Or lvRdate.Items.Count >= COMPARE_LIMIT Then
                        Exit Function
                    End If
                Next nFTPObj
                ' Without an Exit For the loop leaves nFTPObj at Count + 1, which means no remote
                ' match; with an empty listing the loop doesn't run and nFTPObj is 1, which is
                ' still greater than 0.
                If nFTPObj > objDir.Count Then
                    szRemoteFile = m_szRemoteRootFolder & "/" & fileinfo.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                    szRemoteFile = szRemoteFile.Replace("\", "/")
                    Try
                        ' Mode 1 compares local paths, so a file inside a folder already listed as
                        ' local-only is not added again.
                        addItemToListView(LvLName, fileinfo.Name, fileinfo.Directory.FullName, False, 1)
                    Catch
                    End Try
                End If
                If LvLName.Items.Count >= COMPARE_LIMIT Then
                    Exit Function
                End If
            Next fileinfo
            ' Going back to the parent and relisting restores the state the caller expects, as the
            ' contract above requires.
            objFTP.SetFTPParentDirectory()
            Label1.Text = "Examining remote contents..." & vbCrLf & "Scanning: " & objFTP.GetFTPCurrentDirectory()
            objDir = objFTP.GetDirectoryListing("")

        Else
            ' Display The Files In Listview 
            For Each fileinfo In objLocalDir.GetFiles("*")
                szRemoteFile = m_szRemoteRootFolder & "/" & fileinfo.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                szRemoteFile = szRemoteFile.Replace("\", "/")
                Try
                    addItemToListView(LvLName, fileinfo.Name, fileinfo.Directory.FullName, False, 1)
                Catch
                End Try

                If LvLName.Items.Count >= COMPARE_LIMIT Or lvRname.Items.Count >= COMPARE_LIMIT _
              Or lvLdate.Items.Count >= COMPARE_LIMIT Or lvRdate.Items.Count >= COMPARE_LIMIT Then
                    Exit For
                End If
            Next fileinfo
        End If
    End Function

    ''' <summary>
    ''' Recursively lists a remote-only folder and all its contents into lvRname. Precondition: the
    ''' FTP current directory is that folder and objDir is its listing. On a normal return the
    ''' server is back in the parent and objDir lists it.
    ''' </summary>
    Private Function getAllSubcontents()
        Dim nCount As Integer
        If LvLName.Items.Count >= COMPARE_LIMIT Or lvRname.Items.Count >= COMPARE_LIMIT _
               Or lvLdate.Items.Count >= COMPARE_LIMIT Or lvRdate.Items.Count >= COMPARE_LIMIT Then
            Exit Function
        End If
        For nCount = 1 To objDir.Count
            If LvLName.Items.Count >= COMPARE_LIMIT Or lvRname.Items.Count >= COMPARE_LIMIT _
             Or lvLdate.Items.Count >= COMPARE_LIMIT Or lvRdate.Items.Count >= COMPARE_LIMIT Then
                Exit Function
            End If
            ' The "." and ".." entries are skipped so the recursion never enters the same folder
            ' or its parent.
            If objDir.Item(nCount).m_sFileName <> "." And objDir.Item(nCount).m_sFileName <> ".." Then
                If objDir.Item(nCount).m_bDirectory = True Then
                    ' Nested folders are queued as well.
                    arLstLocalDirsToCreate.Add(objDir.Item(nCount).m_sParentDir & "/" & objDir.Item(nCount).m_sFileName)
                    Try
                        ' Mode 2 compares remote paths, so an entry below a folder row already in
                        ' lvRname is not added twice.
                        addItemToListView(lvRname, objDir.Item(nCount).m_sFileName, objDir.Item(nCount).m_sParentDir, True, 2, True)
                    Catch
                    End Try
                Else
                    Try
                        addItemToListView(lvRname, objDir.Item(nCount).m_sFileName, objDir.Item(nCount).m_sParentDir, False, 2, True)
                    Catch
                    End Try
                End If
                ' After the recursive call returns, objDir has been fetched again for this folder
                ' and the loop keeps its index into it, so this relies on the server listing the
                ' folder in the same order each time.
                If objDir.Item(nCount).m_bDirectory Then
                    objFTP.FTPChangeDirectory(objDir.Item(nCount).m_sFileName)
                    Label1.Text = "Examining remote contents..." & vbCrLf & "Scanning: " & objFTP.GetFTPCurrentDirectory()
                    objDir = objFTP.GetDirectoryListing("")
                    'call recursively. 
                    getAllSubcontents()
                End If
            End If
        Next
        ' Returning to the parent keeps the precondition true for the caller's next entry.
        objFTP.SetFTPParentDirectory()
        Label1.Text = "Examining remote contents..." & vbCrLf & "Scanning: " & objFTP.GetFTPCurrentDirectory()
        objDir = objFTP.GetDirectoryListing("")
    End Function

    ''' <summary>
    ''' Matches every remote entry of objDir against the local folder dirInfo, ignoring case. Remote
    ''' folders with no local match are queued and, unless empty, listed in lvRname. Remote files
    ''' with a local match are checked for size and time. Remote files with no match go to lvRname.
    ''' The objDir parameter shadows the field of the same name.
    ''' </summary>
    Function addDirsToDownloadList(ByRef objDir As cFTPDirList, ByRef dirInfo As IO.DirectoryInfo)
        Dim objDInfo As IO.DirectoryInfo
        Dim objFInfo As IO.FileInfo
        Dim bFound As Boolean
        Dim nCount As Integer
        Dim szCfol As String
        Dim szRCreatefol As String
        Try
            For nCount = 1 To objDir.Count
                bFound = False
                ' The Else branch also receives "." and "..", but its m_bDirectory check drops
                ' them, so only plain files are compared there.
                If objDir.Item(nCount).m_bDirectory = True And objDir.Item(nCount).m_sFileName <> "." And objDir.Item(nCount).m_sFileName <> ".." Then
                    For Each objDInfo In dirInfo.GetDirectories("*")
                        If objDir.Item(nCount).m_sFileName.ToLower = objDInfo.Name.ToLower Then
                            bFound = True
                            Exit For
                        End If
                    Next

                    If bFound = False Then
                        arLstLocalDirsToCreate.Add(objDir.Item(nCount).m_sParentDir & "/" & objDir.Item(nCount).m_sFileName)
                        'If directory does not exists in remote then change to root and check for entires.Try to match for any entries 
                        'If any entry exists then add those items to updownFilelist.txt file else don't add and locations.
                        Try
                            ' While connected, the remote folder is peeked into so empty folders
                            ' can be left out; without a connection it is listed unchecked.
                            If objFTP.IsConnected Then
                                szCfol = objFTP.GetFTPCurrentDirectory
                                Dim szCrFol As String = objDir.Item(nCount).m_sParentDir & "/" & objDir.Item(nCount).m_sFileName
                                ' With a remote root of "/" the joined path is "//x"; collapsing
                                ' it gives "/x".
                                szCrFol = szCrFol.Replace("//", "/")
                                objFTP.FTPChangeDirectory(szCrFol)
                                Dim objCurDir As cFTPDirList = objFTP.GetDirectoryListing("")
                                ' A remote folder counts as empty and is not listed when its
                                ' listing is empty, or has two entries that are both "." or
                                ' "..". Any other count is listed.
                                If objCurDir.Count = 0 Or objCurDir.Count = 2 Then
                                    If objCurDir.Count = 2 Then
                                        If objCurDir.Item(0) Is Nothing Then
                                            If Not ((objCurDir.Item(1).m_bDirectory And (objCurDir.Item(1).m_sFileName = "." Or objCurDir.Item(1).m_sFileName = "..")) And (objCurDir.Item(2).m_bDirectory And (objCurDir.Item(2).m_sFileName = "." Or objCurDir.Item(2).m_sFileName = ".."))) Then
                                                addItemToListView(lvRname, objDir.Item(nCount).m_sFileName, objDir.Item(nCount).m_sParentDir, True, 2, True)
                                            End If
                                        End If
                                    End If
                                Else
                                    addItemToListView(lvRname, objDir.Item(nCount).m_sFileName, objDir.Item(nCount).m_sParentDir, True, 2, True)
                                End If
                                ' The listing went into objCurDir, not objDir, so going back to
                                ' the saved directory is all the caller needs.
                                objFTP.FTPChangeDirectory(szCfol)
                            Else
                                addItemToListView(lvRname, objDir.Item(nCount).m_sFileName, objDir.Item(nCount).m_sParentDir, True, 2, True)
                            End If
                        Catch
                        End Try

                    End If
                Else
                    If objDir.Item(nCount).m_bDirectory = False Then
                        bFound = False
                        For Each objFInfo In dirInfo.GetFiles("*")
                            If objDir.Item(nCount).m_sFileName.ToLower = objFInfo.Name.ToLower Then
                                If objDir.Item(nCount).m_lSize <> objFInfo.Length Then
                                    ' These lists use the default mode, which drops rows whose
                                    ' name (here the full path) is already listed, so a pair that
                                    ' travreseLocalAndRemoteDirs also found appears only once.
                                    addItemToListView(lvLsize, objFInfo.FullName, Str(objFInfo.Length), False)
                                    addItemToListView(lvRsize, objDir.Item(nCount).m_sParentDir & "/" & objDir.Item(nCount).m_sFileName, Str(objDir.Item(nCount).m_lSize), False, , True)
                                End If

                                If dateCompare(objDir.Item(nCount).m_sDate, objDir.Item(nCount).m_sTime, objFInfo.FullName) Then
                                    addItemToListView(lvLdate, objFInfo.FullName, formatLocalDate(objFInfo.FullName), False)
                                    addItemToListView(lvRdate, objDir.Item(nCount).m_sParentDir & "/" & objDir.Item(nCount).m_sFileName, objDir.Item(nCount).m_sDate & " " & objDir.Item(nCount).m_sTime, False, , True)
                                End If
                                bFound = True
                                Exit For
                            End If
                        Next
                        ' No local file has this name in any letter case, so the remote file is
                        ' listed as remote-only.
                        If bFound = False Then
                            Try
                                addItemToListView(lvRname, objDir.Item(nCount).m_sFileName, objDir.Item(nCount).m_sParentDir, False, 2, True)

                            Catch

                            End Try
                        End If

                    End If
                End If
                '----
                If LvLName.Items.Count >= COMPARE_LIMIT Or lvRname.Items.Count >= COMPARE_LIMIT _
                  Or lvLdate.Items.Count >= COMPARE_LIMIT Or lvRdate.Items.Count >= COMPARE_LIMIT Then
                    Exit Function
                End If

            Next
        Catch ex As UnauthorizedAccessException
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Adds a row of name, path and a hidden flag ("0" folder, "1" file) to lv, unless it repeats
    ''' an existing row or lies under a folder row already listed. iCompareByName 1 compares local
    ''' paths, 2 compares remote paths in forward-slash form, and the default -1 compares the name
    ''' column only. bRemote picks icons by extension instead of from the file itself.
    ''' </summary>
    Private Function addItemToListView(ByRef lv As ListView, _
                                           ByVal szName As String, ByVal szPath As String, ByVal bFolder As Boolean, _
                                           Optional ByVal iCompareByName As Integer = -1, Optional ByVal bRemote As Boolean = False)
        Dim fileIcon As Icon
        Dim m As Integer
        Dim fNSplit As Integer
        Dim exten As String
        Dim defaultIcon As Icon
        ' The comparison runs on its own thread; the lists and their images are filled on the
        ' window's thread (Mono's controls are safe only on the thread that made them).
        If InvokeRequired Then
            ' The ByRef parameter is copied into a local because a lambda may not use a ByRef
            ' parameter.
            Dim oList As ListView = lv
            Return Invoke(New Func(Of Object)(Function() addItemToListView(oList, szName, szPath, bFolder, iCompareByName, bRemote)))
        End If
        If bFolder = True Then
            For m = 0 To lv.Items.Count - 1
                If iCompareByName = 1 Then
                    ' A folder is skipped when an existing row in another parent folder is one of
                    ' its ancestors. With a row "a" in "C:\d", a new folder "b" in "C:\d\a" gives
                    ' "c:\d\a\b", which starts with "c:\d\a", so "b" is left out because "a"
                    ' already stands for it.
                    If szPath.ToLower <> lv.Items(m).SubItems(1).Text.ToLower _
                    And (szPath & IO.Path.DirectorySeparatorChar & szName).ToLower.StartsWith(lv.Items(m).SubItems(1).Text.ToLower & IO.Path.DirectorySeparatorChar & lv.Items(m).SubItems(0).Text.ToLower) Then
                        Exit Function
                    End If
                Else
                    If iCompareByName = 2 Then
                        Debug.WriteLine(szPath & "/" & szName)
                        ' Remote paths are turned into forward-slash form before being compared
                        ' with the stored rows, which are normalised the same way.
                        szPath = szPath.Replace("\", "/")
                        Debug.WriteLine((lv.Items(m).SubItems(1).Text & "/" & lv.Items(m).SubItems(0).Text).ToLower)
                        If szPath.ToLower <> lv.Items(m).SubItems(1).Text.Replace("\", "/").ToLower _
                        And (szPath & "/" & szName).ToLower.StartsWith((lv.Items(m).SubItems(1).Text.Replace("\", "/") & "/" & lv.Items(m).SubItems(0).Text).ToLower) Then
                            Exit Function
                        End If
                    End If
                End If
            Next
            lv.Items.Add(szName)
            lv.Items(lv.Items.Count - 1).SubItems.Add(szPath)
            lv.Items(lv.Items.Count - 1).SubItems.Add("0")
            ' Folder rows always use image 0, the folder icon that Load added first.
            lv.Items(lv.Items.Count - 1).ImageIndex = 0
        Else
            If iCompareByName = 1 Then
                For m = 0 To lv.Items.Count - 1
                    ' A local file is skipped when its full path equals an existing name or it
                    ' lies under an existing folder row.
                    If (szPath & "\" & szName).ToLower = lv.Items(m).SubItems(0).Text.ToLower Then
                        Exit Function
                    Else
                        If (szPath & IO.Path.DirectorySeparatorChar & szName).ToLower.StartsWith(lv.Items(m).SubItems(1).Text.ToLower & IO.Path.DirectorySeparatorChar & lv.Items(m).SubItems(0).Text.ToLower) Then
                            Exit Function
                        End If
                    End If
                Next
            Else
                If iCompareByName = 2 Then
                    For m = 0 To lv.Items.Count - 1
                        szPath = szPath.Replace("\", "/")
                        ' Same test as mode 1, in forward-slash form for remote paths.
                        If (szPath & "/" & szName).ToLower = lv.Items(m).SubItems(0).Text.Replace("\", "/").ToLower Then
                            Exit Function
                        Else
                            If (szPath & "/" & szName).ToLower.StartsWith(lv.Items(m).SubItems(1).Text.Replace("\", "/").ToLower & "/" & lv.Items(m).SubItems(0).Text.ToLower) Then
                                Exit Function
                            End If
                        End If
                    Next
                Else
                    For m = 0 To lv.Items.Count - 1
                        ' The default mode compares the name column only; the size and date lists
                        ' pass full paths as names, so this drops exact path repeats.
                        If szName.ToLower = lv.Items(m).SubItems(0).Text.ToLower Then
                            Exit Function
                        End If
                    Next

                End If
            End If
            '----- No more existinh with same name . GO ahead adding
            lv.Items.Add(szName)
            lv.Items(lv.Items.Count - 1).SubItems.Add(szPath)
            lv.Items(lv.Items.Count - 1).SubItems.Add("1")
            Try
                ' Local files get their own icon: mode 1 rows are looked up by the full path,
                ' other rows by szName, which for the size and date lists is already the full
                ' path.
                If bRemote = False Then
                    If iCompareByName = 1 Then
                        'As full path exists will not fail.
                        fileIcon = getIcon(szPath & "\" & szName)
                        If fileIcon Is Nothing Then
                            ' With no icon found, the cached default index is reused, or the
                            ' default icon is added once and its index remembered.
                            If m_iDefIndex <> -1 Then
                                lv.Items(lv.Items.Count - 1).ImageIndex = m_iDefIndex
                                Exit Function
                            Else
                                defaultIcon = getDefaultIcon(False)
                                If Not defaultIcon Is Nothing Then
                                    imlIcons.Images.Add(defaultIcon)
                                    m_iDefIndex = imlIcons.Images.Count - 1
                                Else
                                    If m_iDefIndex <> -1 Then
                                        lv.Items(lv.Items.Count - 1).ImageIndex = m_iDefIndex
                                        Exit Function
                                    End If
                                End If
                                lv.Items(lv.Items.Count - 1).ImageIndex = imlIcons.Images.Count - 1
                            End If
                        Else
                            Try
                                ' Each local file adds its own bitmap, and the row takes the last
                                ' image index.
                                imlIcons.Images.Add(fileIcon.ToBitmap())
                            Catch exp As Exception
                                lv.Items(lv.Items.Count - 1).ImageIndex = m_iDefIndex
                                Exit Function
                            End Try
                        End If
                    Else
                        fileIcon = getIcon(szName)
                        If fileIcon Is Nothing Then
                            If m_iDefIndex <> -1 Then
                                lv.Items(lv.Items.Count - 1).ImageIndex = m_iDefIndex
                                Exit Function
                            Else
                                defaultIcon = getDefaultIcon(False)
                                If Not defaultIcon Is Nothing Then
                                    imlIcons.Images.Add(defaultIcon)
                                    m_iDefIndex = imlIcons.Images.Count - 1
                                Else
                                    If m_iDefIndex <> -1 Then
                                        lv.Items(lv.Items.Count - 1).ImageIndex = m_iDefIndex
                                        Exit Function
                                    End If
                                End If
                                lv.Items(lv.Items.Count - 1).ImageIndex = imlIcons.Images.Count - 1
                            End If
                        Else
                            Try
                                imlIcons.Images.Add(fileIcon.ToBitmap())
                            Catch exp As Exception
                                lv.Items(lv.Items.Count - 1).ImageIndex = m_iDefIndex
                                Exit Function
                            End Try
                        End If
                    End If
                    lv.Items(lv.Items.Count - 1).ImageIndex = imlIcons.Images.Count - 1
                Else
                    ' Remote files share one image per extension: "report.TXT" gives ".TXT",
                    ' stored under ".txt", and only the first such file adds an image.
                    fNSplit = szName.LastIndexOf(".")
                    If fNSplit <> -1 Then
                        exten = szName.Substring(szName.LastIndexOf("."))
                        If m_hashTblImg(exten.ToLower) = Nothing Then
                            ' getRemoteIcon adds exactly one image, so the last index is the one
                            ' just stored in the hashtable.
                            getRemoteIcon(exten)
                            lv.Items(lv.Items.Count - 1).ImageIndex = imlIcons.Images.Count - 1
                        Else
                            lv.Items(lv.Items.Count - 1).ImageIndex = m_hashTblImg(exten.ToLower)
                        End If
                    Else
                        ' Files without an extension get a fresh copy of the default icon each
                        ' time.
                        defaultIcon = getDefaultIcon(False)
                        Try
                            imlIcons.Images.Add(defaultIcon)
                        Catch
                        End Try
                        lv.Items(lv.Items.Count - 1).ImageIndex = imlIcons.Images.Count - 1
                    End If
                End If
            Catch
                If m_iDefIndex <> -1 Then
                    lv.Items(lv.Items.Count - 1).ImageIndex = m_iDefIndex
                    Exit Function
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' Gets a shell icon handle for the extension and adds that icon, or the default icon when the
    ''' handle is zero, to imlIcons, recording the new index under the lower-case extension.
    ''' Hashtable.Add throws on a key already present, so callers must first check that the
    ''' extension is not yet cached.
    ''' </summary>
    Private Function getRemoteIcon(ByVal szExt As String)
        Dim hIcon As IntPtr
        hIcon = New IntPtr
        hIcon = getHndToIcon(szExt, False)

        Dim oExtIcon As Icon

        If hIcon.ToInt32 = 0 Then
            Dim defaultIcon As Icon
            defaultIcon = getDefaultIcon(False)
            imlIcons.Images.Add(defaultIcon)
            m_hashTblImg.Add(szExt.ToLower, imlIcons.Images.Count - 1)
            Exit Function
        Else
            oExtIcon = Icon.FromHandle(hIcon)
            imlIcons.Images.Add(oExtIcon)
            m_hashTblImg.Add(szExt.ToLower, imlIcons.Images.Count - 1)
        End If
    End Function

    ''' <summary>
    ''' Returns True when the local file's last write time and the remote date and time strings
    ''' differ by oTime's rules. The remote date must split into at least three space-separated
    ''' parts, or the indexing below throws to the caller.
    ''' </summary>
    Private Function dateCompare(ByVal szRemoteDate As String, ByVal szRemoteTime As String, ByVal szLocalFileName As String) As Boolean
        Dim splitDateTime(2) As String
        Dim iday As Integer
        Dim imonth As Integer
        Dim iyear As Integer
        splitDateTime = szRemoteDate.Split(" ")

        iday = Val(splitDateTime(0))
        imonth = getRemoteMonth(splitDateTime(1))
        iyear = Val(splitDateTime(2))

        If oTime.compareFileDateWithString(FileDateTime(szLocalFileName), szRemoteDate, szRemoteTime, True) <> 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Turns a three-letter English month abbreviation, in any letter case, into 1 to 12; anything
    ''' else gives -1.
    ''' </summary>
    Private Function getRemoteMonth(ByVal szMonth As String) As Integer
        Select Case szMonth.ToLower
            Case "jan"
                Return 1
            Case "feb"
                Return 2
            Case "mar"
                Return 3
            Case "apr"
                Return 4
            Case "may"
                Return 5
            Case "jun"
                Return 6
            Case "jul"
                Return 7
            Case "aug"
                Return 8
            Case "sep"
                Return 9
            Case "oct"
                Return 10
            Case "nov"
                Return 11
            Case "dec"
                Return 12
            Case Else
                Return -1
        End Select
    End Function

    ''' <summary>
    ''' The String parameter is compared against whole numbers, which Option Strict Off allows
    ''' through conversion; 1 to 12 give abbreviations and anything else gives Nothing.
    ''' </summary>
    Private Function getLocalMonth(ByVal iMonth As String) As String
        Select Case iMonth
            Case 1
                Return "Jan"
            Case 2
                Return "Feb"
            Case 3
                Return "Mar"
            Case 4
                Return "Apr"
            Case 5
                Return "May"
            Case 6
                Return "Jun"
            Case 7
                Return "Jul"
            Case 8
                Return "Aug"
            Case 9
                Return "Sep"
            Case 10
                Return "Oct"
            Case 11
                Return "Nov"
            Case 12
                Return "Dec"
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Builds "day month year hh:mm" from the local file's last write time, with an unpadded day
    ''' and zero-padded hour and minute. A file written on the 5th of March at 9:07 gives "5 Mar",
    ''' then the year, then "09:07".
    ''' </summary>
    Private Function formatLocalDate(ByVal szLocalFile As String) As String
        Dim iDay As Integer
        Dim imonth As Integer
        Dim iyear As Integer
        Dim szDate As String
        Dim splitDateTime(4) As String
        imonth = (FileDateTime(szLocalFile).Date).Month
        iDay = FileDateTime(szLocalFile).Date.Day
        szDate = iDay
        iyear = FileDateTime(szLocalFile).Date.Year
        szDate = szDate & " " & Me.getLocalMonth(imonth)
        szDate = szDate & " " & iyear
        splitDateTime(0) = szDate
        splitDateTime(1) = " "
        splitDateTime(2) = Format(FileDateTime(szLocalFile).Hour, "00")
        splitDateTime(3) = ":"
        splitDateTime(4) = Format(FileDateTime(szLocalFile).Minute, "00")
        ' Joining with an empty separator keeps the single space stored in element 1 between the
        ' date and the time.
        szDate = Join(splitDateTime, "")
        Return szDate
    End Function

    ''' <summary>
    ''' Connects, enters the profile's remote root and sets oTime's bias before anything is
    ''' compared, so every later dateCompare uses that bias. It ends by listing the remote root into
    ''' objDir.
    ''' </summary>
    Private Function connectToFTPSite()
        objFTP = New CSocksFTPEngine
        objDir = New cFTPDirList
        objFTP.SetFTPTimeOut(objProfile.m_iOperTimeout, objProfile.m_iDataTimeout)
        Call ConnectToFTPServer()

        objFTP.FTPChangeDirectory(objProfile.m_sRemoteFolder)
        objFTP.ChangeModificationTimeAfterUpload = objProfile.m_bChangeModificationTimeAfterUpload
        If objProfile.m_bChangeModificationTimeAfterUpload Then
            ' Time-zone types: -1 sets the bias to zero, 1 detects it on the server, and 2 and 3
            ' both use the profile's stated difference. Any other value leaves the bias unchanged.
            If objProfile.m_iTimeZonetype = -1 Then
                oTime.SetTimeBiasToZero(objFTP, 0)
            ElseIf objProfile.m_iTimeZonetype = 1 Then
                Dim isFailure As String = oTime.getRemoteTimeBias(objFTP, objDir, GetProfileDescForName(szProfile))
                ' A string that is not Nothing means detection failed; the run goes on and the
                ' failure is only written to the profile's error log.
                If Not isFailure Is Nothing Then
                    ModFnWriteErrorStatmtToErrorLog(szProfile, "Can not detect Remote Time Bias from server. You need to have a permission to read and create file on the remote server.")
                End If
            ElseIf objProfile.m_iTimeZonetype = 2 Then
                oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, objProfile.m_iTimeZoneDifference)
            ElseIf objProfile.m_iTimeZonetype = 3 Then
                oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, objProfile.m_iTimeZoneDifference)
            End If
        Else
            'In case Modification time is not set then set the time bias to zero.
            oTime.SetTimeBiasToZero(objFTP, 0)

        End If

        objDir = objFTP.GetDirectoryListing("")
        '-------------------------------------------
    End Function

    ''' <summary>
    ''' Applies the keep-alive settings, then calls the FTPConnect overload that matches the
    ''' profile's proxy type. An unknown type makes no connection attempt.
    ''' </summary>
    Private Function ConnectToFTPServer()
        Dim regGeneralSettings As frmSettings.udtGeneralSettings
        '-------------------------------------------------------
        ' loads the general settings 
        '---
        regGeneralSettings = RegGetGeneralSettings()
        objFTP.SetFTPKeepAliveSettings(regGeneralSettings.m_bEnableKeepAlive, regGeneralSettings.m_iKeepAliveIntervalSecs, regGeneralSettings.m_sKeepAliveCommand)
        Select Case objProfile.m_iProxyType
            Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, _
                                    objProfile.m_sPassWord, objProfile.m_iServerPort, _
                                    Nothing, objProfile.m_bActive, False)

            Case FTPConnectionTypes.SOCKTYPE_SOCK4
                objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, _
                                    objProfile.m_sPassWord, objProfile.m_sProxyName, _
                                    objProfile.m_iServerPort, objProfile.m_iProxyPort, _
                                    Nothing, False)

            Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                objFTP.FTPConnect(True, objProfile.m_sHostName, objProfile.m_sUserName, _
                                    objProfile.m_sPassWord, objProfile.m_sProxyName, _
                                    objProfile.m_iServerPort, objProfile.m_iProxyPort, _
                                    Nothing, False)

            Case FTPConnectionTypes.SOCKTYPE_SOCK5
                objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, _
                                    objProfile.m_sPassWord, objProfile.m_sProxyName, _
                                    objProfile.m_bUseAunthentication, objProfile.m_iServerPort, _
                                    objProfile.m_iProxyPort, objProfile.m_sLoginName, _
                                    objProfile.m_sLoginPassWord, Nothing, False)


            Case FTPConnectionTypes.SOCKTYPE_DIALUP
                objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, _
                                    objProfile.m_sPassWord, objProfile.m_bAutoDialUp, objProfile.m_sDialUpConnectionName, _
                                    objProfile.m_iServerPort, Nothing, False, False)

            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Sorts lv on the hidden flag column, numerically when the first row's flag is numeric, which
    ''' puts folder rows ("0") apart from file rows ("1"). Assigning ListViewItemSorter is what
    ''' starts the sort; an empty list returns before a sorter is made.
    ''' </summary>
    Private Function sortListview(ByRef lv As ListView)
        Dim bIsDate As Boolean = False
        Dim bIsSize As Boolean = False
        Dim objlv As New clsSortListview
        If lv.Items.Count = 0 Then
            Exit Function
        End If
        Try
            objlv.column = 2
            If IsNumeric(lv.Items(0).SubItems(2).Text.ToUpper.Trim) = True Then
                objlv.mNumeric = True
            Else
                objlv.mNumeric = False
            End If

            If objlv.mIntSelectedCol = 2 Then
                'This will sort in acending order...
                objlv.AltSort = True
                objlv.mIntSelectedCol = -1
            Else
                'This will sort in decending order...
                objlv.mIntSelectedCol = 2

            End If
            lv.ListViewItemSorter = objlv
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Only the two name lists are sorted; the size and date lists keep the order in which pairs
    ''' were found.
    ''' </summary>
    Private Function sortAllListviews()
        sortListview(LvLName)
        sortListview(lvRname)

    End Function
    ''' <summary>
    ''' As Cancel during the scan, this aborts the worker first; as Close afterwards, the thread has
    ''' ended and only the form closes.
    ''' </summary>
    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        If m_threadCompare.IsAlive Then
            m_threadCompare.Abort()
        End If
        Me.Close()
    End Sub


    ''' <summary>
    ''' Must run before the walk, since every remote path and folder comparison depends on these two
    ''' roots.
    ''' </summary>
    Private Function beforeStartOfPorcess()
        m_szLocalRootFolder = objProfile.m_sLocalFolder
        m_szRemoteRootFolder = objProfile.m_sRemoteFolder
    End Function

    Private Function afterEndOfProcess()
        ' Called from the worker thread, so it runs itself again on the window's thread before
        ' touching any control.
        If InvokeRequired Then Return Invoke(New Func(Of Object)(AddressOf afterEndOfProcess))
        Try
            sortAllListviews()
            LnkLblAbort.Visible = False
            ' Hiding Label1 also tells OnClosing that the scan has finished.
            Label1.Visible = False
            TpageName.Enabled = True
            Tpagesize.Enabled = True
            Tpagedate.Enabled = True
            btnok.Enabled = True
            btnok.Text = "&Close"
        Catch ex As Exception
            If ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) = False Then
                Dim frmscBug As New frmSendError
                With frmscBug
                    .FormNameForBug = "FrmFilesComparator"
                    .SubroutineNameForBug = "afterEndOfProcess"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmscBug.ShowDialog()
            End If
            Close()
        End Try
    End Function

    ''' <summary>
    ''' Handles notifications from LvLName's column header. Each one is read first as NMHDR for its
    ''' code and then as NMHEADER for the column, and column 2 is forced back to zero width whenever
    ''' it is resized or clicked, so the sort flag stays hidden. Errors are only written to debug
    ''' output.
    ''' </summary>
    Private Sub lstProfileWndProc_CallBackProc(ByRef m As Message) Handles lstProfileWndProc.CallBackProc
        Dim phdr As NMHDR
        Dim nHdr1 As NMHEADER
        Dim nHdr2 As NMHEADER
        Dim nHdr3 As NMHEADER
        Dim nHdr4 As NMHEADER

        Dim iI As Integer
        Dim iL As Integer
        Dim iC4 As Integer
        Dim iC9 As Integer
        Dim ic5 As Integer

        Try
            Select Case m.Msg
                Case WM_NOTIFY
                    phdr = Marshal.PtrToStructure(m.LParam, phdr.GetType)
                    Select Case phdr.code
                        ' Double-clicking a divider and live tracking are left to the default
                        ' behaviour.
                        Case HDN_DIVIDERDBLCLICK
                        Case HDN_ENDTRACK
                            nHdr1 = Marshal.PtrToStructure(m.LParam, nHdr1.GetType)
                            ' On the end of a drag, only columns other than 0 and 1 lead to the
                            ' hidden column being reset.
                            Select Case nHdr1.iItem
                                Case 0
                                Case 1
                                Case Else
                                    If LvLName.Columns(2).Width > 0 Then
                                        LvLName.Columns(2).Width = 0
                                    End If
                            End Select
                        Case HDN_TRACK
                            nHdr2 = Marshal.PtrToStructure(m.LParam, nHdr2.GetType)
                            Select Case nHdr2.iItem
                                Case 0
                                Case 1
                                Case 2
                            End Select
                        Case HDN_ITEMCHANGED
                            nHdr3 = Marshal.PtrToStructure(m.LParam, nHdr3.GetType)
                            Select Case nHdr3.iItem
                                Case 0
                                Case 1
                                Case 2
                                    If LvLName.Columns(2).Width > 0 Then
                                        LvLName.Columns(2).Width = 0
                                    End If
                            End Select
                        Case HDN_ITEMCLICK
                            nHdr4 = Marshal.PtrToStructure(m.LParam, nHdr4.GetType)
                            Select Case nHdr4.iItem
                                Case 0
                                Case 1
                                Case 2
                                    If LvLName.Columns(2).Width > 0 Then
                                        LvLName.Columns(2).Width = 0
                                    End If
                            End Select
                    End Select
            End Select
        Catch ex As Exception
            Debug.WriteLine("Ignored Erorr with Files Comparator listview resized :" & ex.Message)
        End Try

    End Sub
End Class
End Namespace
