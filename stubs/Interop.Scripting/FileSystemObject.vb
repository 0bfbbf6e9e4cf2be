' Stand-in for the Windows Script runtime's FileSystemObject (a COM library, reached through its
' interop assembly Interop.Scripting, not to be had here): Scripting.FileSystemObject,
' FileSystemObjectClass, Drive and DriveTypeConst, with the members that the program calls, done
' over System.IO. This machine's drive is its root folder "/", a fixed drive. Some files import
' the assembly's name, Interop.Scripting, as a namespace; it holds the FileSystemObject too.

Imports System.IO

Namespace Scripting

    Public Enum DriveTypeConst
        UnknownType = 0
        Removable = 1
        Fixed = 2
        Remote = 3
        CDRom = 4
        RamDisk = 5
    End Enum

    ''' <summary>
    ''' A drive, that is a mounted file system.
    ''' </summary>
    Public Class Drive
        Private ReadOnly m_oInfo As DriveInfo

        Friend Sub New(ByVal info As DriveInfo)
            m_oInfo = info
        End Sub

        Public ReadOnly Property DriveType() As DriveTypeConst
            Get
                Select Case m_oInfo.DriveType
                    Case IO.DriveType.Fixed
                        Return DriveTypeConst.Fixed
                    Case IO.DriveType.Removable
                        Return DriveTypeConst.Removable
                    Case IO.DriveType.Network
                        Return DriveTypeConst.Remote
                    Case IO.DriveType.CDRom
                        Return DriveTypeConst.CDRom
                    Case IO.DriveType.Ram
                        Return DriveTypeConst.RamDisk
                    Case Else
                        Return DriveTypeConst.UnknownType
                End Select
            End Get
        End Property
    End Class

    Public Class FileSystemObject

        ''' <summary>
        ''' The drive that DriveSpec names: a mount point, given with or without its trailing
        ''' separator, so "" and "/" both name the root drive. A name that is no drive here fails
        ''' as a missing drive does.
        ''' </summary>
        Public Function GetDrive(ByVal DriveSpec As String) As Drive
            Dim sName As String = DriveSpec.TrimEnd("/"c, "\"c)
            For Each oInfo As DriveInfo In DriveInfo.GetDrives()
                If oInfo.Name.TrimEnd("/"c, "\"c) = sName Then Return New Drive(oInfo)
            Next
            Throw New DriveNotFoundException("Drive not found: " & DriveSpec)
        End Function

    End Class

    ''' <summary>
    ''' The creatable class of the FileSystemObject.
    ''' </summary>
    Public Class FileSystemObjectClass
        Inherits FileSystemObject
    End Class

End Namespace

Namespace Interop.Scripting

    ''' <summary>
    ''' The FileSystemObject under the interop assembly's name.
    ''' </summary>
    Public Class FileSystemObject
        Inherits Global.Scripting.FileSystemObject
    End Class

End Namespace
