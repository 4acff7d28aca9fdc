Option Explicit On
Option Strict On

Imports System.IO
Imports System.IO.DriveType
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' ToString returns Path as well, so the default member and string conversion give the same
''' text.
''' </summary>
<VB6Object("Scripting.Drive", DefaultMember:="Path")> _
Public Class VB6Drive

    Private _driveInfo As DriveInfo 'armazena informações sobre o drive
    Private _rootFolder As VB6Folder ' pasta raiz do drive

    '***************************************************************************
    'Construtor
    '***************************************************************************
    Friend Sub New(ByVal driveLetter As String)
        ' DriveInfo throws ArgumentException when the argument is not a drive letter or root
        ' such as "C", "C:" or "C:\". The constructor is Friend, so only this assembly creates
        ' drives.
        _driveInfo = New DriveInfo(driveLetter)
    End Sub

    '***************************************************************************
    'Implementação dos operadores de conversão
    '***************************************************************************
    ' se usar o construtor private New() .. o conversor não funciona
    Public Shared Widening Operator CType(ByVal obj As VB6Drive) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Drive)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Drive
        Return VB6Variant.ConvertToType(Of VB6Drive)(var)
    End Operator

    ' método padrão
    Public Overrides Function ToString() As String
        Return Path
    End Function

    '***************************************************************************
    'Disponibiliza a quantidade de bytes livres no Drive, deve ser usado em 
    'conjunto com a propriedade path, pois não há como saber qual drive o objeto
    'armazena
    '***************************************************************************
    Public ReadOnly Property AvailableSpace() As Long
        Get
            ' AvailableFreeSpace honours per-user disk quotas, so it can be smaller than
            ' FreeSpace on the same drive. It throws IOException when the drive is not ready.
            Return _driveInfo.AvailableFreeSpace
        End Get
    End Property

    '***************************************************************************
    'Retorna uma letra de drive em letras maiusculas
    '***************************************************************************
    Public ReadOnly Property DriveLetter() As String
        Get
            ' Name always starts with the letter, so one character is enough. It is
            ' upper-cased to match Path.
            Return _driveInfo.Name.Substring(0, 1).ToUpper
        End Get
    End Property

    '***************************************************************************
    'Retorna uma constante da coleção drivetypeconst
    '***************************************************************************
    Public ReadOnly Property DriveType() As Scripting.DriveTypeConst
        Get
            Dim driveTmp As Scripting.DriveTypeConst
            Select Case Me._driveInfo.DriveType
                ' NoRootDirectory has no counterpart in the legacy constants, so it is
                ' reported as UnknownType.
                Case Unknown, NoRootDirectory : driveTmp = Scripting.DriveTypeConst.UnknownType
                Case Removable : driveTmp = Scripting.DriveTypeConst.Removable
                Case Fixed : driveTmp = Scripting.DriveTypeConst.Fixed
                Case Network : driveTmp = Scripting.DriveTypeConst.Remote
                Case CDRom : driveTmp = Scripting.DriveTypeConst.CDRom
                Case Ram : driveTmp = Scripting.DriveTypeConst.RamDisk
                ' Covers any DriveType value not listed above, so the property never returns
                ' an unmapped value.
                Case Else : driveTmp = Scripting.DriveTypeConst.UnknownType
            End Select
            Return driveTmp
        End Get
    End Property

    '***************************************************************************
    'Retorna uma string com o nome do sistema de arquivos do drive
    '***************************************************************************
    Public ReadOnly Property FileSystem() As String
        Get
            ' DriveFormat throws IOException when IsReady is False, for example an empty CD
            ' drive.
            Return _driveInfo.DriveFormat
        End Get
    End Property

    '***************************************************************************
    'Disponibiliza a quantidade de bytes livres no Drive, só deve ser usado juntamente
    'com Path, pois a classe não sabe qual é armazenada
    '***************************************************************************
    Public ReadOnly Property FreeSpace() As Long
        Get
            ' TotalFreeSpace counts all free bytes on the volume, ignoring quotas. It throws
            ' IOException when the drive is not ready.
            Return _driveInfo.TotalFreeSpace
        End Get
    End Property

    '***************************************************************************
    'Retorna se um Drive está ou não Pronto (True) para ser executada alguma 
    'ação. Por exemplo : Drive de CD sem um disco dentro
    '***************************************************************************
    Public ReadOnly Property IsReady() As Boolean
        Get
            ' Callers should test this before reading the space, label or file system
            ' properties.
            Return _driveInfo.IsReady
        End Get
    End Property

    '***************************************************************************
    'Retorna o caminho da raiz de um drive
    '***************************************************************************
    Public ReadOnly Property Path() As String
        Get
            ' Takes the first two characters of a lettered Name, so "c:\" becomes "C:" with no
            ' trailing backslash. RootFolder and ToString depend on this form. A mount point such
            ' as "/" is taken whole.
            Return If(_driveInfo.Name Like "?:*", _driveInfo.Name.Substring(0, 2).ToUpper, _driveInfo.Name)
        End Get
    End Property

    '***************************************************************************
    'Retorna um objeto Folder para o objeto raiz do drive
    '*************************************************************************** 
    Public ReadOnly Property RootFolder() As VB6Folder
        Get
            ' Created on the first call and cached, so every later call returns the same
            ' VB6Folder instance.
            If _rootFolder Is Nothing Then
                ' Uses Name, which keeps the trailing backslash, so the folder is the root
                ' "C:\" and not the current directory of "C:".
                _rootFolder = New VB6Folder(_driveInfo.Name)
            End If
            Return _rootFolder
        End Get
    End Property

    '***************************************************************************
    'Disponibiliza o número de série de um drive removível
    '***************************************************************************
    Public ReadOnly Property SerialNumber() As Integer
        Get
            ' Receives the two-character Path, for example "C:".
            Return APIWrappers.GetSerialNumber(Me.Path)
        End Get
    End Property

    '***************************************************************************
    'Nome de compartilhamento de um drive de rede. Não é suportado e sempre
    'retorna uma string vazia
    '***************************************************************************  
    <VB6Annotation(WarningID:=VB6WarningID.FileSystemObject_ShareName)> _
    <Obsolete("A propriedade ShareName não é suportada e sempre retorna uma string vazia.")> _
    Public ReadOnly Property ShareName() As String
        Get
            Return ""
        End Get
    End Property

    '***************************************************************************
    'Retorna o total de tamanho de um drive
    '***************************************************************************
    Public ReadOnly Property TotalSize() As Long
        Get
            ' TotalSize throws IOException when the drive is not ready.
            Return _driveInfo.TotalSize
        End Get
    End Property

    '***************************************************************************
    'Retorna o label ou nome de um determinado drive
    '***************************************************************************
    Public ReadOnly Property VolumeName() As String
        Get
            ' VolumeLabel throws IOException when the drive is not ready.
            Return _driveInfo.VolumeLabel
        End Get
    End Property
End Class
