Imports System.Threading
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
''' <summary>
''' Cleanup of one profile: lists the files and folders of the remote site that are no longer
''' present in the local folder and deletes the ones the user checks. frmMain shows it modally and
''' runs the work on its oCleanupThread (FnCleanupThread calls Connect, then fnthread); the form
''' starts that thread once it is shown. fnthread gathers the list through cCleanUpCache, shows it,
''' then waits for Delete and deletes the chosen items on the same thread, so that Cancel or closing
''' the form stops it at any point through CleanupCancelled.
''' </summary>
Public Class frmRemoteCleanUp
    Inherits System.Windows.Forms.Form

    ''' <summary>Raised on the form's thread once the list is shown.</summary>
    Public Event GotCleanupList()
    ''' <summary>Raised when the user cancels or closes the form before the cleanup ended.</summary>
    Public Event CleanupCancelled(ByVal sProfileName As String)
    ''' <summary>Raised on the form's thread when the list could not be gathered.</summary>
    Public Event ErrorInCleanup(ByVal sErrorString As String)

    Private Delegate Sub StringInvoker(ByVal sText As String)
    Private Delegate Sub ItemStatusInvoker(ByVal sName As String, ByVal sStatus As String, ByVal iProgress As Integer)

    Private WithEvents m_oCleanUp As cCleanUpCache
    Private m_sProfileName As String
    Private m_oCleanUpFileRecs() As udtCleanupFileRec
    Private m_oChosenRecs() As udtCleanupFileRec
    Private m_oDeleteChosen As New ManualResetEvent(False)
    Private m_oFrmNotify As frmNotify
    Private m_sCleanUpError As String
    ''' <summary>
    ''' True once the work has ended (done, failed or cancelled), so that closing the form no longer
    ''' asks frmMain to stop the thread.
    ''' </summary>
    Private m_bFinished As Boolean = False

    Public Sub New(ByVal sProfileName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_sProfileName = sProfileName
        ' Empties the profile's cache files and prepares the engine; it does not connect.
        m_oCleanUp = New cCleanUpCache(sProfileName)
    End Sub

    Public Sub SetCleanUpProfileName(ByVal sProfileName As String)
        m_sProfileName = sProfileName
        Me.Text = "Auto FTP Manager - Cleanup : " & GetProfileDescForName(sProfileName)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        SetHelpString(Me, "WhatIsCleanup.htm")
        m_oFrmNotify = New frmNotify("Searching the remote site for files and folders that are not present locally. Please wait...")
        m_oFrmNotify.Show(Me)
        Application.DoEvents()
        ' frmMain creates and names the cleanup thread before it shows this form and leaves the
        ' start to the form.
        gfrm_main.oCleanupThread.Start()
    End Sub

    ''' <summary>
    ''' Runs on the cleanup thread. Returns "" when connected, otherwise the server's message
    ''' (frmMain then shows it and closes the form).
    ''' </summary>
    Public Function Connect() As String
        Dim sRet As String
        sRet = m_oCleanUp.Connect()
        If sRet = Nothing Then
            Return ""
        End If
        m_bFinished = True
        Me.Invoke(New MethodInvoker(AddressOf CloseNotify))
        Return sRet
    End Function

    ''' <summary>
    ''' Runs on the cleanup thread after Connect: gathers the list, shows it, waits for Delete and
    ''' deletes the chosen items.
    ''' </summary>
    Public Sub fnthread()
        Dim sRet As String

        sRet = m_oCleanUp.CallGetCacheWithSubFolders()
        ' Errors other than the server's are reported through eError and return Nothing.
        If sRet = Nothing Then
            sRet = m_sCleanUpError
        End If
        If sRet <> Nothing Then
            m_bFinished = True
            Me.Invoke(New StringInvoker(AddressOf ReportError), New Object() {sRet})
            Exit Sub
        End If

        m_oCleanUpFileRecs = m_oCleanUp.GetCleanUpListFromFiles()
        Me.Invoke(New MethodInvoker(AddressOf ShowCleanupList))

        ' Delete (or an empty list) sets the event; Cancel aborts this thread while it waits.
        m_oDeleteChosen.WaitOne()

        m_oCleanUp.CleanUp(m_oChosenRecs)
        m_oCleanUp.DeleteFiles()
        Me.Invoke(New MethodInvoker(AddressOf CleanupDone))
    End Sub

    Private Sub CloseNotify()
        If m_oFrmNotify IsNot Nothing Then
            m_oFrmNotify.Close()
            m_oFrmNotify = Nothing
        End If
    End Sub

    Private Sub ReportError(ByVal sError As String)
        CloseNotify()
        ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_CONNECT_FAILED, sError, Me)
        RaiseEvent ErrorInCleanup(sError)
    End Sub

    Private Sub ShowCleanupList()
        Dim i As Integer
        Dim oItem As ListViewItem

        CloseNotify()
        lstCleanUp.Items.Clear()
        If m_oCleanUpFileRecs IsNot Nothing Then
            For i = 0 To m_oCleanUpFileRecs.Length - 1
                oItem = New ListViewItem(m_oCleanUpFileRecs(i).m_sName)
                If m_oCleanUpFileRecs(i).m_bIsDirectory Then
                    oItem.SubItems.Add("Folder")
                Else
                    oItem.SubItems.Add("File")
                End If
                oItem.SubItems.Add("")
                oItem.Checked = True
                lstCleanUp.Items.Add(oItem)
            Next
        End If

        If lstCleanUp.Items.Count = 0 Then
            lblStatus.Text = "The remote site holds no file or folder that is absent locally."
            ' Nothing to choose: the thread goes on and ends the cleanup.
            m_oChosenRecs = Nothing
            m_oDeleteChosen.Set()
        Else
            lblStatus.Text = lstCleanUp.Items.Count & " item(s) on the remote site are not present locally. Check the ones to delete and click Delete."
            btnDelete.Enabled = True
            btnSelectAll.Enabled = True
        End If
        RaiseEvent GotCleanupList()
    End Sub

    Private Sub SetItemStatus(ByVal sName As String, ByVal sStatus As String, ByVal iProgress As Integer)
        Dim oItem As ListViewItem
        For Each oItem In lstCleanUp.Items
            If oItem.Text = sName Then
                oItem.SubItems(2).Text = sStatus
                oItem.EnsureVisible()
                Exit For
            End If
        Next
        If iProgress >= 0 Then
            ProgressBar1.Value = Math.Min(iProgress, 100)
        End If
    End Sub

    Private Sub CleanupDone()
        m_bFinished = True
        ProgressBar1.Value = 100
        If lstCleanUp.Items.Count > 0 Then
            lblStatus.Text = "Cleanup completed."
        End If
        btnDelete.Enabled = False
        btnSelectAll.Enabled = False
        btnCancel.Text = "&Close"
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim oItem As ListViewItem
        Dim oChosen As New ArrayList
        Dim oRec As udtCleanupFileRec
        Dim sFolder As String
        Dim bInsideChosenFolder As Boolean

        If lstCleanUp.CheckedItems.Count = 0 Then
            Exit Sub
        End If
        For Each oItem In lstCleanUp.CheckedItems
            ' An item inside a chosen folder goes with the folder's recursive delete.
            bInsideChosenFolder = False
            For Each oRec In oChosen
                If oRec.m_bIsDirectory Then
                    sFolder = oRec.m_sName
                    If oItem.Text.StartsWith(sFolder & "/") Then
                        bInsideChosenFolder = True
                        Exit For
                    End If
                End If
            Next
            If bInsideChosenFolder Then
                oItem.SubItems(2).Text = "Deleted with its folder"
            Else
                oRec = New udtCleanupFileRec
                oRec.m_sName = oItem.Text
                oRec.m_bIsDirectory = (oItem.SubItems(1).Text = "Folder")
                oChosen.Add(oRec)
            End If
        Next
        m_oChosenRecs = CType(oChosen.ToArray(GetType(udtCleanupFileRec)), udtCleanupFileRec())

        btnDelete.Enabled = False
        btnSelectAll.Enabled = False
        lstCleanUp.Enabled = False
        lblStatus.Text = "Deleting the checked items from the remote site..."
        m_oDeleteChosen.Set()
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim oItem As ListViewItem
        For Each oItem In lstCleanUp.Items
            oItem.Checked = True
        Next
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        CloseNotify()
        If Not m_bFinished Then
            m_bFinished = True
            ' frmMain aborts the cleanup thread, whether it is still listing, waiting for the
            ' choice or deleting.
            RaiseEvent CleanupCancelled(m_sProfileName)
        End If
        MyBase.OnClosing(e)
    End Sub

    Private Sub m_oCleanUp_eError(ByVal sMessage As String) Handles m_oCleanUp.eError
        m_sCleanUpError = sMessage
    End Sub

    Private Sub m_oCleanUp_eStartingDelete(ByVal sFileOrFolderName As String, ByVal bIsDirectory As Boolean) Handles m_oCleanUp.eStartingDelete
        Me.Invoke(New ItemStatusInvoker(AddressOf SetItemStatus), New Object() {sFileOrFolderName, "Deleting...", -1})
    End Sub

    Private Sub m_oCleanUp_eDeletionComplete(ByVal sFileOrFolderName As String, ByVal bIsDirectory As Boolean, ByVal iItemsDeleted As Integer, ByVal iTotalItems As Integer) Handles m_oCleanUp.eDeletionComplete
        ' iItemsDeleted is the zero-based index of the item just deleted.
        Me.Invoke(New ItemStatusInvoker(AddressOf SetItemStatus), New Object() {sFileOrFolderName, "Deleted", CInt(((iItemsDeleted + 1) * 100) / iTotalItems)})
    End Sub

    Private Sub m_oCleanUp_eDeletionFailed(ByVal sFileOrFolderName As String, ByVal bIsDirectory As Boolean, ByVal sErrorString As String) Handles m_oCleanUp.eDeletionFailed
        Me.Invoke(New ItemStatusInvoker(AddressOf SetItemStatus), New Object() {sFileOrFolderName, "Failed : " & sErrorString, -1})
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lstCleanUp As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lstCleanUp = New System.Windows.Forms.ListView
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.colType = New System.Windows.Forms.ColumnHeader
        Me.colStatus = New System.Windows.Forms.ColumnHeader
        Me.lblStatus = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(8, 8)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(496, 32)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Cleanup removes from the remote site the files and folders that are no longer pres" & _
        "ent in the profile's local folder."
        '
        'lstCleanUp
        '
        Me.lstCleanUp.CheckBoxes = True
        Me.lstCleanUp.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colType, Me.colStatus})
        Me.lstCleanUp.FullRowSelect = True
        Me.lstCleanUp.HideSelection = False
        Me.lstCleanUp.Location = New System.Drawing.Point(8, 44)
        Me.lstCleanUp.Name = "lstCleanUp"
        Me.lstCleanUp.Size = New System.Drawing.Size(496, 220)
        Me.lstCleanUp.TabIndex = 1
        Me.lstCleanUp.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Remote File / Folder"
        Me.colName.Width = 290
        '
        'colType
        '
        Me.colType.Text = "Type"
        Me.colType.Width = 60
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 140
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(8, 270)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(496, 30)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = ""
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 304)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(496, 16)
        Me.ProgressBar1.TabIndex = 3
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Enabled = False
        Me.btnSelectAll.Location = New System.Drawing.Point(8, 330)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(80, 24)
        Me.btnSelectAll.TabIndex = 4
        Me.btnSelectAll.Text = "Select &All"
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(336, 330)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 24)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "&Delete"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(424, 330)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        '
        'frmRemoteCleanUp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(512, 362)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lstCleanUp)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRemoteCleanUp"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Auto FTP Manager - Cleanup"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
