' Keeps the quick-connect profile descriptions in two places: a text file with one description per
' line under the application's startup folder, and the in-memory ArrayList g_arLstQuickConnect.
' addQuickConnect, rewriteQuickList and editQuickConnect each write the file and read or change
' the memory list. getQuickConnectList only reads the file and returns a fresh list, leaving the
' global as it is. GetProfileForQuickConnect builds a full profile record from the quick-connect
' fields. For the description it uses generateUniqueQuickConnectID, which avoids names already
' shown under the first two root nodes of the main form's profile tree.
Imports System.IO

Namespace AutoFTPManager.AFMQuickConnectFunctions

Module modQuickConnect
	''' <summary>
	''' Relative to Application.StartupPath; every method joins the two by plain concatenation, so
	''' the leading backslash supplies the path separator.
	''' </summary>
	Public g_fileQuickConnect As String = "\Data\QuickConnect.WUM"
	''' <summary>
	''' In-memory copy of the stored descriptions; rewriteQuickList writes it back in this order and
	''' isQuickConnectProfile searches it.
	''' </summary>
	Public g_arLstQuickConnect As New ArrayList

	''' <summary>
	''' Returns the file's lines in file order, or an empty list when the file does not exist.
	''' </summary>
	Public Function getQuickConnectList() As ArrayList
		Dim fs As StreamReader
		Dim arLst As New ArrayList
		Dim szQuick As String
        If Not System.IO.File.Exists(Application.StartupPath + g_fileQuickConnect) Then
            Return arLst
        End If
		Dim sProfileDescs() As String = AutoFTPManager.AFMProfileFunctions.modProfile.GetProfileDescList
		' When the profile description list holds exactly one entry, the stored file is deleted
		' and an empty list is returned without reading it.
		If sProfileDescs.Length = 1 Then
			If System.IO.File.Exists(Application.StartupPath + g_fileQuickConnect) Then
				System.IO.File.Delete(Application.StartupPath + g_fileQuickConnect)
			End If
			Return arLst
		End If
        fs = New System.IO.StreamReader(Application.StartupPath + g_fileQuickConnect)
		' ReadLine gives Nothing only at end of file, so blank lines are kept as empty entries.
		While True
			szQuick = fs.ReadLine
			If szQuick Is Nothing Then Exit While

			arLst.Add(szQuick)
		End While
		fs.Close()
		Return arLst
	End Function
	''' <summary>
	''' FileMode.Append creates the file if it is missing, so the first quick connect needs no
	''' separate create step; the memory list is updated only after the write has succeeded.
	''' </summary>
	Public Function addQuickConnect(ByVal szQuickName As String)
        Dim fw As New StreamWriter(New FileStream(Application.StartupPath + g_fileQuickConnect, FileMode.Append))
		fw.WriteLine(szQuickName)
		fw.Close()
		g_arLstQuickConnect.Add(szQuickName)
	End Function
	''' <summary>
	''' Recreates the file from g_arLstQuickConnect; an empty memory list leaves an empty file
	''' rather than no file.
	''' </summary>
	Public Function rewriteQuickList()
		Dim i As Integer
        If System.IO.File.Exists(Application.StartupPath + g_fileQuickConnect) Then
            System.IO.File.Delete(Application.StartupPath + g_fileQuickConnect)
        End If
        Dim fw As New System.IO.StreamWriter(New FileStream(Application.StartupPath + g_fileQuickConnect, FileMode.Append))
		For i = 0 To g_arLstQuickConnect.Count - 1
			fw.WriteLine(g_arLstQuickConnect(i))
		Next
		fw.Close()
	End Function
    ''' <summary>
    ''' Starts from the host name and moves to the next candidate on each case-insensitive clash:
    ''' host + "-Quick Connect", then "-Quick Connect-0", "-1" and so on, because nAttach starts at
    ''' 0. Example: with "srv" and "srv-Quick Connect" both under root node 1, the first inner loop
    ''' ends at "srv-Quick Connect-0".
    ''' </summary>
    Public Function generateUniqueQuickConnectID(ByVal szHostName As String) As String
        Dim nCtr As Integer
        Dim fDone, fBegun As Boolean
        Dim szToCheck As String
        Dim nAttach As Integer
        fDone = False
        fBegun = False
        szToCheck = "-Quick Connect"
        nCtr = 0

        Dim szTest As String
        szTest = szHostName
        While True
            ' Checks the candidate against the direct children of root node 1; the loop below does
            ' the same for root node 0.
            While True
                fDone = False
                For i As Integer = 0 To gfrm_main.trvProfiles.Nodes(1).GetNodeCount(False) - 1
                    If gfrm_main.trvProfiles.Nodes(1).Nodes(i).Text.ToLower = szTest.ToLower Then
                        fDone = True
                        Exit For
                    End If
                Next
                If fDone Then
                    If fBegun = False Then
                        szTest = szHostName + szToCheck
                        fBegun = True
                    Else
                        szTest = szHostName + szToCheck + "-" + CStr(nAttach)
                        nAttach = nAttach + 1
                    End If
                Else
                    Exit While
                End If
            End While
            ' fBegun and nAttach carry over from the node 1 loop, so the suffix keeps counting up
            ' rather than restarting.
            While True
                fDone = False
                For i As Integer = 0 To gfrm_main.trvProfiles.Nodes(0).GetNodeCount(False) - 1
                    If gfrm_main.trvProfiles.Nodes(0).Nodes(i).Text.ToLower = szTest.ToLower Then
                        fDone = True
                        Exit For
                    End If
                Next
                If fDone Then
                    If fBegun = False Then
                        szTest = szHostName + szToCheck
                        fBegun = True
                    Else
                        szTest = szHostName + szToCheck + "-" + CStr(nAttach)
                        nAttach = nAttach + 1
                    End If
                Else
                    Exit While
                End If
            End While
            ' A rename forced by node 0 can land on a name already used under node 1, so the whole
            ' pass repeats until node 1 has no match.
            If Not checkProfilesForUniqueID(szTest) Then
                Exit While
            End If
        End While

        Return szTest


    End Function
	''' <summary>
	''' Case-insensitive search of root node 1's direct children only; True means the name is taken.
	''' </summary>
	Private Function checkProfilesForUniqueID(ByVal szDescription As String) As Boolean
		For i As Integer = 0 To gfrm_main.trvProfiles.Nodes(1).GetNodeCount(False) - 1
			If gfrm_main.trvProfiles.Nodes(1).Nodes(i).Text.ToLower = szDescription.ToLower Then
				Return True
			End If
		Next
		Return False

	End Function
	''' <summary>
	''' Searches only the memory list, not the file, so a description present in the file but not
	''' loaded into g_arLstQuickConnect is not found.
	''' </summary>
	Public Function isQuickConnectProfile(ByVal szProfileDescription As String) As Boolean
		For i As Integer = 0 To g_arLstQuickConnect.Count - 1
			If szProfileDescription = g_arLstQuickConnect(i) Then
				Return True
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' Backslashes in the remote folder become forward slashes, and the user name and remote folder
	''' are trimmed while the password is kept as given. The local folder is the user's Documents
	''' folder, and the other settings are fixed defaults. On any exception the error form is shown
	''' and the uninitialised rec is returned instead of the partly filled record.
	''' </summary>
	Public Function GetProfileForQuickConnect(ByVal szHostname As String, ByVal szUserID As String, ByVal szPassword As String, ByVal szPortNo As String, ByVal szRemoteFolder As String) As AutoFTPManager.AFMProfileFunctions.modProfile.udtProfileRec
		Dim rec As AutoFTPManager.AFMProfileFunctions.modProfile.udtProfileRec
		Dim tmprec As AutoFTPManager.AFMProfileFunctions.modProfile.udtProfileRec
		Try
            tmprec.m_oIgnoreList = New cIgnoreList
			Dim szProfileDesc As String
			szProfileDesc = generateUniqueQuickConnectID(szHostname)
			If szRemoteFolder.IndexOf("\") <> -1 Then
                szRemoteFolder = szRemoteFolder.Replace("\", "/")
			End If
			tmprec.m_sProfileDesc = szProfileDesc
			tmprec.m_sHostName = szHostname

			tmprec.m_sUserName = szUserID.Trim
			tmprec.m_sPassWord = szPassword
			tmprec.m_sLocalFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)

			tmprec.m_sRemoteFolder = szRemoteFolder.Trim
			tmprec.m_oIgnoreList = New cIgnoreList
			tmprec.m_oIncludeList = New cIncludeList

			' Val reads leading digits and stops at the first non-numeric character, so "21abc"
			' gives 21 and an empty or non-numeric port gives 0.
			tmprec.m_iServerPort = CInt(Val(Trim(szPortNo)))
			tmprec.m_iOperTimeout = 90
			tmprec.m_iDataTimeout = 50

			tmprec.m_iLoginRetries = 1
			tmprec.m_bActive = False
			tmprec.m_bResumeDownload = True
			tmprec.m_bResumeUpload = True
			tmprec.m_bSafeTransfer = True
			tmprec.m_iLfnp = 4
			tmprec.m_iRfnp = 2
			tmprec.m_iLfoldernp = 12
			tmprec.m_iRfoldernp = 16
			tmprec.m_bInclSubFol = True
			tmprec.m_bRemoteCache = False
			tmprec.m_iCacheExpiry = -1
			tmprec.m_iRfNewer = 0
			tmprec.m_iLfNewer = 0
			tmprec.m_ilsize = 0
			tmprec.m_irsize = 0
			tmprec.m_actionrule = AutoFTPManager.AFMProfileFunctions.modProfile.eActionRules.TIME_STAMP
			tmprec.m_bChangeModificationTimeAfterUpload = True
            Return tmprec

		Catch e As Exception
			Dim oForm As frmSendError
			oForm = New frmSendError
			With oForm
				.FormNameForBug = "modQuickConnect"
				.SubroutineNameForBug = "GetProfileForQuickConnect"
				.ErrDescriptionForBug = e.Message
				.Errn = -1
				.ErrStacktrace = e.StackTrace
				.Errp = e.Source
			End With
			oForm.ShowDialog()
		End Try
		Return rec
	End Function

	Public Function editQuickConnect(ByVal olddesc As String, ByVal newdesc As String)

		Try


            ' Reads all lines, deletes the file, then recreates it with CreateNew. Every line
            ' equal to olddesc (case-sensitive String.Compare) is written as newdesc.
            Dim fs As New System.IO.StreamReader(New System.IO.FileStream(Application.StartupPath + g_fileQuickConnect, FileMode.Open))
			If Not fs Is Nothing Then
				Dim ctr As Integer
				' Grows by one slot per line read. After the loop, ctr is the line count and the
				' slot that received Nothing is trimmed off; for example, three lines leave ctr =
				' 3 and indices 0 to 2.
				Dim szContent(1) As String
				While True
					szContent(ctr) = fs.ReadLine
					If szContent(ctr) Is Nothing Then
						Exit While
					End If
					ctr = ctr + 1
					ReDim Preserve szContent(ctr)
				End While
				ReDim Preserve szContent(ctr - 1)
                fs.Close()
                System.IO.File.Delete(Application.StartupPath + g_fileQuickConnect)


				Dim fd As New System.IO.StreamWriter(New System.IO.FileStream(Application.StartupPath + g_fileQuickConnect, FileMode.CreateNew))

                For i As Integer = 0 To ctr - 1
                    If Not String.Compare(szContent(i), olddesc) = 0 Then
                        fd.WriteLine(szContent(i))
                    Else
                        fd.WriteLine(newdesc)
                    End If
                Next
                fd.Close()
                ' Inserting newdesc at olddesc's index pushes olddesc one place down, and Remove
                ' then drops its first occurrence, so newdesc takes over olddesc's position.
                g_arLstQuickConnect.Insert(g_arLstQuickConnect.IndexOf(olddesc), newdesc)
                g_arLstQuickConnect.Remove(olddesc)
			End If
		Catch objX As Exception
			Dim oForm As frmSendError
			oForm = New frmSendError
			With oForm
				.FormNameForBug = "modQuickConnect"
				.SubroutineNameForBug = "editQuickConnect"
				.ErrDescriptionForBug = objX.Message
				.Errn = -1
				.ErrStacktrace = objX.StackTrace
				.Errp = objX.Source
			End With
			oForm.ShowDialog()
		End Try

	End Function
End Module
End Namespace
