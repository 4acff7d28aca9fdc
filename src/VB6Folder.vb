''' <summary>
''' Wraps one DirectoryInfo. The wrapper stays valid until Delete succeeds.
''' </summary>
<VB6Object("Scripting.Folder", DefaultMember:="Path")>
Public Class VB6Folder
    ''' <summary>
    ''' DirectoryInfo caches times and attributes on first read and is not refreshed here. Later
    ''' reads can show the state from that first read.
    ''' </summary>
    Private _folderInfo As IO.DirectoryInfo

    Friend Sub New(ByVal path As String)
        _folderInfo = New IO.DirectoryInfo(path)
    End Sub

    ''' <summary>
    ''' Copia esta pasta e todo seu conteúdo para outro local.
    ''' </summary>
    ''' <param name="destination">O nome de destino do arquivo ou da pasta a ser copiado; não pode conter um curinga.</param>
    Public Sub Copy(ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        ' The destination is the new folder's full path. This instance keeps pointing at the
        ' original folder.
        EnsureFolderIsValid()

        Dim fso As New VB6FileSystemObject()

        fso.CopyFolder(Path, destination, overWriteFiles)
    End Sub

    ''' <summary>
    ''' Cria um novo arquivo de textoQue pode ser usado para gravar dados no arquivo.
    ''' </summary>
    ''' <param name="fileName">O nome do arquivo a ser criado.</param>
    ''' <param name="overwrite">Indica se <paramref name="fileName"/> será substituído, caso já exista.</param>
    ''' <param name="unicode">Indica se <paramref name="fileName"/> será criado como um arquivo Unicode ou ASCII.</param>
    ''' <exception cref="T:System.ArgumentException">
    ''' <para><paramref name="fileName"/> seja uma <paramref name="fileName"/> vazia do Visual Basic <see cref="F:Microsoft.VisualBasic.vbNullString"/>.</para>
    ''' </exception>
    Public Function CreateTextFile(ByVal fileName As String, Optional ByVal overwrite As Boolean = True, Optional ByVal unicode As Boolean = False) As VB6TextStream
        EnsureFolderIsValid()

        Dim textStream As New VB6TextStream()

        textStream.CreateTextFile(fileName, overwrite, unicode)

        Return textStream
    End Function

    ''' <summary>
    ''' É feita uma tentativa de exclusão da pasta indicada por esta instância.
    ''' </summary>
    ''' <param name="force">True para substituir o atributo Somente Leitura definido para indicar a exclusão da pasta; False (padrão) para não.</param>
    ''' <exception cref="T:System.IO.DirectoryNotFoundException">
    ''' <para>O diretório não existe.</para>
    ''' </exception>
    ''' <exception cref="T:System.ArgumentNullException">
    ''' <para><paramref name="path"/> seja Nothing.</para>
    ''' </exception>
    Public Sub Delete(Optional ByVal force As Boolean = False)
        EnsureFolderIsValid()

        Dim fso As New VB6FileSystemObject()

        fso.DeleteFolder(_folderInfo.FullName, force)
        ' The reference is cleared only after DeleteFolder returns, so a failed delete leaves the
        ' instance usable.
        _folderInfo = Nothing
    End Sub

    ''' <summary>
    ''' Every public member calls this first. After Delete it makes them raise runtime error 76
    ''' instead of acting on a removed path.
    ''' </summary>
    Private Sub EnsureFolderIsValid()
        If _folderInfo Is Nothing Then
            Err.Raise(76)
        End If
    End Sub


    ''' <summary>Move this folder and its contents to a different location.</summary>
    ''' <param name="destination">
    ''' The destination path to where the files or folders are to be moved; 
    ''' it cannot contain a wildcard character.
    ''' </param>
    Public Sub Move(ByVal destination As String)
        EnsureFolderIsValid()

        Dim fso As New VB6FileSystemObject()

        Dim destinationExisted As Boolean = IO.Directory.Exists(destination)

        fso.MoveFolder(_folderInfo.FullName, destination)

        If destinationExisted Then
            destination = IO.Path.Combine(destination, _folderInfo.Name)
        End If

        _folderInfo = New IO.DirectoryInfo(destination)
    End Sub


    ''' <summary>
    ''' Converts an instance into a VB6Variant.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6Folder) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ''' <summary>
    ''' Converts a VB6Variant into a VB6Folder.
    ''' </summary>
    ''' <param name="var">The VB6Variant.</param>
    ''' <returns>A VB6Folder.</returns>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Folder
        Return VB6Variant.ConvertToType(Of VB6Folder)(var)
    End Operator


    ''' <summary>
    ''' Returns Path as a String.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Path
    End Function

    ''' <summary>Retorna ou define a propriedade <see cref="T:Scripting.FileAttribute"/>  de um arquivo ou pasta.</summary>
    ''' <returns>A propriedade <see cref="T:Scripting.FileAttribute"/>  de um arquivo ou objeto folder.</returns>
    ''' <exception cref="T:System.ArgumentOutOfRangeException">A propriedade obsoleta <paramref name="Compressed"/>  foi especificada para definir <see cref="P:Scripting.VB6File.Attributes"/>  ou <see cref="P:Scripting.VB6Folder.Attributes"/> .</exception><exception cref="T:System.IO.DirectoryNotFoundException">A pasta especificada não pode ser encontrada.-ou-O caminho foi inválido (por exemplo, ele está em uma unidade não mapeada)</exception><exception cref="T:System.IO.IOException">O caminho é um arquivo.</exception><exception cref="T:System.ArgumentException">Um valor diferente de um <see cref="T:Scripting.FileAttribute"/>  foi especificado.</exception><filterpriority>2</filterpriority>
    Public Property Attributes() As Scripting.FileAttribute
        Get
            EnsureFolderIsValid()

            Return FsoHelpers.FromNetFileAttributes(_folderInfo.Attributes)
        End Get
        Set(value As Scripting.FileAttribute)
            EnsureFolderIsValid()

            ' The Scripting flags are converted to System.IO flags before being written.
            _folderInfo.Attributes = FsoHelpers.ToNetFileAttributes(value)
        End Set
    End Property

    ''' <summary>
    ''' Retorna os dados da criação de um arquivo ou pasta.
    ''' </summary>
    ''' <returns>Contém a data da criação de um arquivo ou pasta.</returns>
    ''' <exception cref="T:System.IO.DirectoryNotFoundException">O diretório não existe.</exception><exception cref="T:System.IO.IOException">Ocorre um erro de I/O.<paramref name="path"/> é uma Nothing referência ( Nothing no Visual Basic).</exception><exception cref="T:System.UnauthorizedAccessException">Acesso de leitura ao <paramref name="path"/> é negado.</exception><exception cref="T:System.ArgumentException">O caminho é uma cadeia de caracteres vazio ("") ou contém apenas espaços em branco.O caminho contém um ou mais caracteres inválidos, conforme definido pelo <see cref="M:System.IO.Path.GetInvalidPathChars"/> de método.</exception><exception cref="T:System.IO.PathTooLongException">O caminho, o nome do arquivo ou ambos excedem o tamanho máximo do sistema.Por exemplo, em plataformas baseadas em Windows, os caminhos devem ter menos de 248 caracteres e os nomes de arquivo devem ter menos de 260 caracteres.</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property DateCreated() As Date
        Get
            EnsureFolderIsValid()

            ' For a folder that does not exist, DirectoryInfo returns a default placeholder time
            ' instead of throwing. Times are local.
            Return _folderInfo.CreationTime
        End Get
    End Property

    ''' <summary>Retorna a hora da última vez em que este arquivo ou pasta foi acessado.</summary>
    ''' <returns>O dia, data e hora da última vez em que este arquivo ou pasta foi acessado.</returns>
    ''' <exception cref="T:System.IO.IOException">Ocorre um erro de I/O.</exception><exception cref="T:System.ArgumentException">O caminho parâmetro está em um conflito com o sistema operacional.</exception><exception cref="T:System.UnauthorizedAccessException">Acesso de leitura ao <paramref name="path"/> é negado.</exception><exception cref="T:System.ArgumentNullException">O <paramref name="path"/> é uma referência nula (Nothing in Visual Basic).</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property DateLastAccessed() As Date
        Get
            EnsureFolderIsValid()

            Return _folderInfo.LastAccessTime
        End Get
    End Property

    ''' <summary>Retorna a hora da última vez em que o arquivo determinado ou pasta foi escrito.</summary>
    ''' <returns>Retorna a hora da última vez que este arquivo ou pasta foi gravada.</returns>
    ''' <exception cref="T:System.IO.IOException">Ocorre um erro de I/O.</exception><exception cref="T:System.ArgumentException">O caminho parâmetro está em um conflito com o sistema operacional.</exception><exception cref="T:System.UnauthorizedAccessException">Acesso de leitura ao <paramref name="path"/> é negado.</exception><exception cref="T:System.ArgumentNullException">O <paramref name="path"/> é uma referência nula (Nothing in Visual Basic).</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property DateLastModified() As Date
        Get
            EnsureFolderIsValid()

            Return _folderInfo.LastWriteTime
        End Get
    End Property

    ''' <summary>Retorna a letra da unidade em que uma pasta ou um arquivo reside.</summary>
    ''' <returns>Retorna a letra da unidade de disco em que uma pasta ou um arquivo reside.</returns>
    ''' <exception cref="T:System.IO.IOException">O nome do arquivo ou a unidade combinada com o caminho tem mais de 260 caracteres, o que excede o tamanho máximo do sistema.</exception><exception cref="T:System.Security.SecurityException">O chamador não possui a permissão necessária.</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property Drive() As VB6Drive
        Get
            EnsureFolderIsValid()

            ' Root.Name is the root segment, for example "C:\" for "C:\data".
            Return New VB6Drive(_folderInfo.Root.Name)
        End Get
    End Property

    ''' <summary>Fornece a lista de arquivos em uma pasta.</summary>
    ''' <returns>Retorna uma <see cref="T:Scripting.Files"/>  coleção de todos os  <see cref="T:Scripting.File"/>  objetos em uma pasta.</returns>
    ''' <filterpriority>2</filterpriority>
    Public ReadOnly Property Files() As VB6Files
        Get
            EnsureFolderIsValid()

            ' Built fresh on each read from this folder's top-level files only.
            Return New VB6Files(Path)
        End Get
    End Property

    ''' <summary>Indica se a pasta especificada é a pasta raiz de uma unidade.</summary>
    ''' <returns>True se a pasta especificada é raiz; caso contrário, False.</returns>
    ''' <exception cref="T:System.ArgumentException">O arquivo ou caminho especificado é inválido.</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property IsRootFolder() As Boolean
        Get
            EnsureFolderIsValid()

            ' Parent is Nothing only at a root, such as "C:\" or a UNC share root.
            Return _folderInfo.Parent Is Nothing
        End Get
    End Property

    ''' <summary>Retorna o nome de um arquivo ou de uma pasta.</summary>
    ''' <returns>Retorna o nome do arquivo ou pasta especificada pela propriedade do <see cref="P:Scripting.VB6File.Path"/>  ou  <see cref="P:Scripting.VB6Folder.Path"/> .</returns>
    ''' <filterpriority>2</filterpriority>
    Public ReadOnly Property Name() As String
        Get
            EnsureFolderIsValid()

            Return _folderInfo.Name
        End Get
    End Property

    ''' <summary>Fornece o caminho da pasta onde o arquivo ou pasta existe.</summary>
    ''' <returns>Retorna o caminho até a pasta ou arquivo.</returns>
    ''' <exception cref="T:System.ArgumentException">Path está vazio ou o nome do arquivo é uma string vazia ("") ou contém apenas espaços em branco.Path ou filename contém um ou mais caracteres de caminho inválidos.</exception><exception cref="T:System.IO.PathTooLongException">O caminho, o nome do arquivo ou ambos excedem o tamanho máximo do sistema.Por exemplo, em plataformas baseadas em Windows, os caminhos devem ter menos de 248 caracteres e os nomes de arquivo devem ter menos de 260 caracteres.</exception><exception cref="T:System.Security.SecurityException">O solicitante não tem permissão para acessar o diretório.</exception><exception cref="T:System.ArgumentNullException">Path é uma referência nula (Nothing in Visual Basic).</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property ParentFolder() As VB6Folder
        Get
            EnsureFolderIsValid()

            Dim parent As IO.DirectoryInfo = _folderInfo.Parent

            If parent Is Nothing Then
                Return Nothing
            End If

            Return New VB6Folder(parent.FullName)
        End Get
    End Property

    ''' <summary>Retorna o caminho para um arquivo ou uma pasta.</summary>
    ''' <returns>O caminho para a pasta ou arquivo, dependendo do método usado.</returns>
    ''' <exception cref="T:System.ArgumentException">Path está vazio ou o nome do arquivo é uma cadeia de caracteres vazio ("") ou contém apenas espaços em branco.Path ou filename contém um ou mais caracteres de caminho inválidos.</exception><exception cref="T:System.IO.PathTooLongException">O caminho, o nome do arquivo ou ambos excedem o tamanho máximo do sistema.Por exemplo, em plataformas baseadas em Windows, os caminhos devem ter menos de 248 caracteres e os nomes de arquivo devem ter menos de 260 caracteres.</exception><exception cref="T:System.Security.SecurityException">O solicitante não tem permissão para acessar o diretório.</exception><exception cref="T:System.ArgumentNullException">Path é uma referência nula (Nothing in Visual Basic).</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property Path() As String
        Get
            EnsureFolderIsValid()

            Return _folderInfo.FullName
        End Get
    End Property

    ''' <summary>Retorna o nome de arquivo ou o nome de pasta no formato 8.3.</summary>
    ''' <returns>O atual nome de arquivo ou nome de pasta no formato 8.3.</returns>
    ''' <exception cref="T:System.ArgumentException">O arquivo ou caminho especificado é inválido.</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property ShortName() As String
        Get
            EnsureFolderIsValid()

            Dim shortFileName As String = ""
            Dim shortFolderPath As String = Me.ShortPath
            Dim pathRoot As String = ""

            ' Only the last segment of ShortPath is kept, so ShortName always matches the end of
            ' ShortPath.
            FsoHelpers.ExtractPathAndFileName(shortFolderPath, pathRoot, shortFileName)

            Return shortFileName
        End Get
    End Property

    ''' <summary>Retorna o caminho abreviado.</summary>
    ''' <returns>O atual caminho de arquivo ou pasta no formato 8.3.</returns>
    ''' <exception cref="T:System.ArgumentException">O arquivo ou caminho especificado é inválido.</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property ShortPath() As String
        Get
            EnsureFolderIsValid()

            Return APIWrappers.GetShortFileName(_folderInfo.FullName)
        End Get
    End Property

    ''' <summary>Retorna o tamanho de uma pasta.</summary>
    ''' <returns>O tamanho da pasta.</returns>
    ''' <filterpriority>2</filterpriority>
    Public ReadOnly Property Size() As Long
        Get
            EnsureFolderIsValid()

            ' Computed by FsoHelpers on every read and not cached here.
            Return FsoHelpers.GetFolderSize(_folderInfo.FullName)
        End Get
    End Property

    ''' <summary>Fornece uma coleção de todas as pastas contidas em uma especificada pasta.</summary>
    ''' <returns>Retorna um <see cref="T:Scripting.Folders"/>  recolhimento dos <see cref="T:Scripting.Folder"/>  objetos contidos em uma pasta.</returns>
    ''' <filterpriority>2</filterpriority>
    Public ReadOnly Property SubFolders() As VB6Folders
        Get
            EnsureFolderIsValid()

            ' A new collection on each read, listing only direct subfolders.
            Return New VB6Folders(_folderInfo.FullName)
        End Get
    End Property

    ''' <summary>Retorna informação sobre o tipo de uma pasta ou um arquivo.</summary>
    ''' <returns>Os tipos são retornados como: &quot;Arquivos compactados&quot;, &quot;Biblioteca de Links Dinâmicos&quot;, &quot;Unidade de CD-ROM&quot;, &quot;Unidade de disco rígido da rede&quot;, &quot;Disquete&quot;, &quot;Disco local&quot;, &quot;Desconhecido&quot;, ou uma descrição de tipo registrada pelo usuário, tal como, &quot;Documento Microsoft Word&quot;.</returns>
    ''' <exception cref="T:System.ArgumentException">O arquivo ou caminho especificado é inválido.</exception><filterpriority>2</filterpriority>
    Public ReadOnly Property [Type]() As String
        Get
            EnsureFolderIsValid()

            ' A folder that is not a root reports "File Folder". For a root, the text follows the
            ' drive type, and any type not listed, fixed disks included, reports "Local Disk". The
            ' strings are fixed English whatever the system language.
            If Not IsRootFolder() Then
                Return "File Folder"
            Else
                Dim rootDrive As New VB6Drive(Path())

                Select Case rootDrive.DriveType
                    Case Scripting.DriveTypeConst.Removable
                        Return "Removable Disk"
                    Case Scripting.DriveTypeConst.Remote
                        Return "Remote Disk"
                    Case Scripting.DriveTypeConst.CDRom
                        Return "CD Drive"
                    Case Else
                        Return "Local Disk"
                End Select
            End If
        End Get
    End Property

End Class
