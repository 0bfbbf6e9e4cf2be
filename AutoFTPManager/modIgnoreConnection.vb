' Reads a stored profile by name through ProfileRead and returns one of the ignore lists kept in
' its ignore-list object: remote entries, local files or extensions. Each call reads the profile
' again, so nothing is cached between calls. The structure holds a profile's connection settings
' as plain fields.
Namespace AutoFTPManager
Public Module modIgnoreConnection
	''' <summary>
	''' Value type: assigning it copies every field, so changing a copy leaves the source unchanged.
	''' </summary>
	Public Structure udtIgnoreConnectionParams
		Dim m_sProfileName As String
		Dim m_sHostName As String
		Dim m_sUserName As String
		Dim m_sPassWord As String
		Dim m_sLocalFolder As String
		Dim m_sRemoteFolder As String
		Dim m_bInclSubFol As Boolean
		Dim m_iProxyType As FTPConnectionTypes
		Dim m_sProxyName As String
		Dim m_iProxyPort As Integer
		Dim m_bUseAunthentication As Boolean
		Dim m_sLoginName As String
		Dim m_sLoginPassWord As String
		Dim m_sDialUpConnectionName As String
		Dim m_bAutoDialUp As Boolean
		Dim m_iServerPort As Integer
		Dim m_bActive As Boolean
		
		
		''' <summary>
		''' Sets only the String fields to Nothing. The Boolean and numeric fields keep their
		''' values.
		''' </summary>
		Private Sub ClearStrings()
			m_sProfileName = Nothing
			m_sHostName = Nothing
			m_sUserName = Nothing
			m_sPassWord = Nothing
			m_sLocalFolder = Nothing
			m_sRemoteFolder = Nothing
			m_sProxyName = Nothing
			m_sLoginName = Nothing
			m_sDialUpConnectionName = Nothing
		End Sub
	End Structure
	
	Public Function GlbGetRemoteIgnoreList(ByVal sProfileName As String) As String()
		Dim tmpPr As AFMProfileFunctions.modProfile.udtProfileRec = AFMProfileFunctions.modProfile.ProfileRead(sProfileName)
		If tmpPr.m_oIgnoreList IsNot Nothing Then
			Return tmpPr.m_oIgnoreList.GetRemoteIgnoreList()
		Else
			' A profile with no ignore-list object yields Nothing rather than an empty array, so
			' callers must test for Nothing before reading the list.
			Return Nothing
		End If
	End Function
	
	Public Function GlbGetLocalIgnoreList(ByVal sProfileName As String) As String()
		Dim tmpPr As AFMProfileFunctions.modProfile.udtProfileRec = AFMProfileFunctions.modProfile.ProfileRead(sProfileName)
		If tmpPr.m_oIgnoreList IsNot Nothing Then
			Return tmpPr.m_oIgnoreList.GetLocalFileIgnoreList()
		Else
			Return Nothing
		End If
	End Function
	
	Public Function GlbGetExtensionIgnoreList(ByVal sProfileName As String) As String()
		Dim tmpPr As AFMProfileFunctions.modProfile.udtProfileRec = AFMProfileFunctions.modProfile.ProfileRead(sProfileName)
		If tmpPr.m_oIgnoreList IsNot Nothing Then
			Return tmpPr.m_oIgnoreList.GetExtensionIgnoreList()
		Else
			Return Nothing
		End If
	End Function
End Module
End Namespace
