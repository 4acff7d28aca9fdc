''' <summary>
''' Exposes the Scripting.FileSystemObject members over System.IO and My.Computer.FileSystem. Some
''' failures surface as runtime errors through Err.Raise, and others as the .NET exceptions of the
''' calls underneath.
''' </summary>
<VB6Object("Scripting.FileSystemObject")>
Public Class VB6FileSystemObject
    Private _drives As VB6Drives

    ''' <summary>
    ''' Combina um caminho com o nome de um arquivo.
    ''' </summary>
    ''' <param name="path">O caminho.</param>
    ''' <param name="name">O nome do arquivo.</param>
    ''' <returns>Uma string com o caminho e o nome do arquivo combinados.</returns>
    Public Function BuildPath(ByVal path As String, ByVal name As String) As String

        ' Path.Combine returns the second argument unchanged when it is rooted, so a leading
        ' separator would throw away path completely. Removing one separator keeps the join:
        ' BuildPath("C:\a", "\b.txt") gives "C:\a\b.txt". Only one character is removed, so "\\b"
        ' still counts as rooted. A Nothing name throws NullReferenceException here.
        If name.StartsWith(IO.Path.DirectorySeparatorChar) Then
            name = name.Substring(1)
        End If

        Return IO.Path.Combine(path, name)
    End Function

    ''' <summary>
    ''' Copia um arquivo para um outro local.
    ''' </summary>
    ''' <param name="source">O arquivo de origem.</param>
    ''' <param name="destination">A pasta de destino.</param>
    ''' <param name="overWriteFiles">Indica se os arquivos de destino serão sobrescritos.</param>
    ''' <exception cref="T:System.ArgumentException">O parâmetro <paramref name="source"/> é uma Nothing referência ( Nothing no Visual Basic), uma string de comprimento zero, serve apenas de espaço em branco, ou contém um curinga em diretório.</exception><filterpriority>2</filterpriority>
    Public Sub CopyFile(ByVal source As String, ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        Dim directory As String = String.Empty
        Dim fileName As String = String.Empty

        ' ContainsWildcards fills directory and fileName through its ByRef arguments, and only the
        ' pattern branch uses them.
        If FsoHelpers.ContainsWildcards(source, directory, fileName) Then
            ' Only the top level of directory is searched, so matching files in subfolders are
            ' left alone.
            Dim files = My.Computer.FileSystem.GetFiles(directory, FileIO.SearchOption.SearchTopLevelOnly, fileName)

            ' A pattern that matches no file raises runtime error 53 instead of doing nothing.
            If files.Count > 0 Then
                For Each file As String In files
                    ' In the pattern branch, destination must be a folder and each copy keeps its
                    ' own file name. A failure partway leaves the files already copied in place.
                    IO.File.Copy(file, IO.Path.Combine(destination, IO.Path.GetFileName(file)), overWriteFiles)
                Next file
            Else
                Err.Raise(53)
            End If
        Else
            ' Without a wildcard, destination is either a folder, in which case the copy keeps the
            ' source name, or the full target file path.
            If FsoHelpers.IsFolder(destination) Then
                destination = IO.Path.Combine(destination, IO.Path.GetFileName(source))
            End If

            ' When overWriteFiles is False, an existing target makes File.Copy throw IOException.
            IO.File.Copy(source, destination, overWriteFiles)
        End If
    End Sub

    ''' <summary>
    ''' Copia uma pasta de um local para outro.
    ''' </summary>
    ''' <param name="source">O caminho de origem.</param>
    ''' <param name="destination">O destino.</param>
    ''' <exception cref="T:System.FileIO.PathTooLongException">O caminho de arquivo resultando do parâmetro <paramref name="destination"/> é muito longo.</exception><exception cref="T:System.IO.DirectoryNotFoundException">O caminho de arquivo resultante do parâmetro <paramref name="source"/> não existe.</exception><exception cref="T:System.ArgumentNullException">Qualquer um dos parâmetros é Nothing referência no Visual Basic.</exception><exception cref="T:System.IO.DirectoryNotFoundException">O diretório de destino existe.</exception><exception cref="T:System.IO.IOException">Existe um arquivo ou pasta no local de destino.</exception>
    Public Sub CopyFolder(ByVal source As String, ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        Dim directory As String = String.Empty
        Dim fileName As String = String.Empty

        If FsoHelpers.ContainsWildcards(source, directory, fileName) Then
            Dim folders = My.Computer.FileSystem.GetDirectories(directory, FileIO.SearchOption.SearchTopLevelOnly, fileName)

            If folders.Count > 0 Then
                For Each folder In folders
                    Dim pathRoot As String = IO.Path.GetPathRoot(folder)
                    Dim folderName As String = String.Empty

                    ' Only folderName is used from this call. It is the last path segment of the
                    ' match and becomes the copy's name under destination.
                    FsoHelpers.ExtractPathAndFileName(folder, pathRoot, folderName)

                    My.Computer.FileSystem.CopyDirectory(folder, IO.Path.Combine(destination, folderName), overWriteFiles)
                Next folder
            Else
                ' A folder pattern that matches nothing raises runtime error 76, while file
                ' patterns in this class raise 53.
                Err.Raise(76)
            End If
        Else
            ' Without a wildcard, destination is the full path of the copy itself, not a parent
            ' folder, which differs from CopyFile. When overWriteFiles is False, CopyDirectory
            ' throws IOException if a file already exists at the target.
            My.Computer.FileSystem.CopyDirectory(source, destination, overWriteFiles)
        End If
    End Sub

    ''' <summary>
    ''' Cria uma nova pasta.
    ''' </summary>
    ''' <param name="path">O caminho da nova pasta.</param>
    ''' <returns>Um objeto <see cref="T:Scripting.Folder"/> que representa a pasta recém-criada.</returns>
    ''' <exception cref="T:System.ArgumentException">O parâmetro <paramref name="path"/> é um Nothing referência ( Nothing no Visual Basic) ou uma string de comprimento zero.</exception>
    ''' <filterpriority>1</filterpriority>
    Public Function CreateFolder(ByVal path As String) As VB6Folder
        ' Directory.CreateDirectory returns without error when the folder exists. This check is
        ' what makes an existing folder raise runtime error 58.
        If IO.Directory.Exists(path) Then Err.Raise(58)

        IO.Directory.CreateDirectory(path)

        Return New VB6Folder(path)
    End Function

    ''' <summary>
    ''' Cria um novo arquivo de texto.
    ''' </summary>
    ''' <param name="fileName">O nome do arquivo a ser criado.</param>
    ''' <param name="overwrite">Indica se <paramref name="fileName"/> será substituído, caso já exista.</param>
    ''' <param name="unicode">Indica se <paramref name="fileName"/> será criado como um arquivo Unicode ou ASCII.</param>
    ''' <returns>Um objeto <see cref="T:Scripting.TextStream"/> que pode ser usado para gravar dados no arquivo.</returns>
    ''' <exception cref="T:System.ArgumentException">
    ''' <para><paramref name="fileName"/> seja uma <paramref name="fileName"/> vazia do Visual Basic <see cref="F:Microsoft.VisualBasic.vbNullString"/>.</para>
    ''' </exception>
    ''' <filterpriority>1</filterpriority>
    Public Function CreateTextFile(ByVal fileName As String, Optional ByVal overwrite As Boolean = True, Optional ByVal unicode As Boolean = False) As VB6TextStream

        ' The file is created inside VB6TextStream.CreateTextFile. Any failure there propagates,
        ' and no stream is returned.
        Dim textStream As New VB6TextStream()

        textStream.CreateTextFile(fileName, overwrite, unicode)

        Return textStream
    End Function

    ''' <summary>
    ''' Exclui um ou mais arquivos.
    ''' </summary>
    ''' <param name="fileSpec">O nome do arquivo ou arquivos a serem excluídos.</param>
    ''' <param name="force">Indica se arquivos ou pastas com o atributo Somente Leitura são excluídos.</param>
    Public Sub DeleteFile(ByVal fileSpec As String, Optional ByVal force As Boolean = False)
        Dim directory As String = String.Empty
        Dim fileName As String = String.Empty

        If FsoHelpers.ContainsWildcards(fileSpec, directory, fileName) Then
            ' Uses the same top-level pattern search as CopyFile. Each match is deleted with the
            ' same force flag.
            Dim files = My.Computer.FileSystem.GetFiles(directory, FileIO.SearchOption.SearchTopLevelOnly, fileName)

            If files.Count > 0 Then
                For Each file As String In files
                    FsoHelpers.DeleteFile(file, force)
                Next file
            Else
                ' A pattern that matches no file raises runtime error 53, unlike DeleteFolder.
                Err.Raise(53)
            End If
        Else
            FsoHelpers.DeleteFile(fileSpec, force)
        End If
    End Sub

    ''' <summary>
    ''' Exclui uma pasta existente.
    ''' </summary>
    ''' <param name="fileSpec">O nome da pasta a ser excluída.</param>
    ''' <param name="force">Padrão é false. Se true, itens na pasta que contém atributos Somente Leitura também são excluídos.</param>
    ''' <exception cref="T:System.IO.DriveNotFoundException">A unidade de disco especificada não está disponível, ou o nome ou o número da unidade é inválidos.</exception><exception cref="T:System.IO.DirectoryNotFoundException">O diretório não existe.</exception><exception cref="T:System.ArgumentException">O parâmetro <paramref name="fileSpec"/> é Nothing ( Nothing no Visual Basic).</exception><exception cref="T:System.IO.DirectoryNotFoundException">O arquivo ou o caminho especificado é inválido, como estar em uma unidade não mapeada.</exception><exception cref="T:System.IO.DirectoryNotFoundException"><paramref name="fileSpec"/> é um diretório.</exception><exception cref="T:System.IO.IOException">O caminho <paramref name="fileSpec"/> é um arquivo.-ou-O processo não tem permissão de acesso .</exception><exception cref="T:System.UnauthorizedAccessException">Um diretório ou arquivo dentro do caminho não foi encontrado.-ou-O caminho de arquivo é muito longo.</exception><filterpriority>2</filterpriority>
    Public Sub DeleteFolder(ByVal fileSpec As String, Optional ByVal force As Boolean = False)
        Dim directory As String = String.Empty
        Dim fileName As String = String.Empty

        ' Unlike DeleteFile, a pattern that matches no folder returns quietly here and raises no
        ' error.
        If FsoHelpers.ContainsWildcards(fileSpec, directory, fileName) Then
            Dim folders = My.Computer.FileSystem.GetDirectories(directory, FileIO.SearchOption.SearchTopLevelOnly, fileName)

            If folders.Count > 0 Then
                For Each folder In folders
                    FsoHelpers.DeleteFolder(folder, force)
                Next folder
            End If
        Else
            FsoHelpers.DeleteFolder(fileSpec, force)
        End If
    End Sub

    ''' <summary>
    ''' Retorna um valor booleano que indica se uma unidade de disco especificada existe.
    ''' </summary>
    ''' <param name="driveSpec">Uma especificação de caminho que inclui a letra de uma unidade válida ou uma especificação de caminho UNC para um computador compartilhado.</param>
    ''' <returns>True se a unidade existir, senão False.</returns>
    ''' <exception cref="T:System.ArgumentNullException"> é Nothing referência ( Nothing no Visual Basic).</exception>
    Public Function DriveExists(ByVal driveSpec As String) As Boolean
        ' Environment.GetLogicalDrives returns roots such as "C:\", and Array.IndexOf compares
        ' them exactly. The input is therefore uppercased and widened to that form: "c" and "c:"
        ' both become "C:\". Longer input, such as a folder path or a UNC share, matches only if
        ' it equals a root string exactly; a mount point such as "/" is also matched as given.
        ' A Nothing driveSpec throws NullReferenceException.
        Dim drivePath As String = driveSpec.ToUpper()

        If drivePath.Length = 1 Then
            drivePath &= ":\"
        ElseIf drivePath.Length = 2 Then
            drivePath &= "\"
        End If

        Return Array.IndexOf(Environment.GetLogicalDrives(), drivePath) > -1 OrElse Array.IndexOf(Environment.GetLogicalDrives(), driveSpec) > -1
    End Function

    ''' <summary>
    ''' Retorna um valor booleano que indica se um arquivo especificado existe.
    ''' </summary>
    ''' <param name="fileSpec">Uma especificação de caminho que inclui o nome de um arquivo existente. Curingas não são permitidos.</param>
    ''' <returns>True se a <paramref name="fileSpec"/> existir, senão False.</returns>
    ''' <exception cref="T:System.ArgumentNullException"> é Nothing referência ( Nothing no Visual Basic).</exception><filterpriority>2</filterpriority>
    Public Function FileExists(ByVal fileSpec As String) As Boolean
        ' File.Exists returns False, not an exception, for missing, invalid or inaccessible paths.
        Return IO.File.Exists(VB6Support.FixNullString0(fileSpec))
    End Function

    ''' <summary>
    ''' Retorna um valor booleano que indica se uma pasta especificada existe.
    ''' </summary>
    ''' <param name="folderSpec">Uma especificação de caminho que inclui o nome de uma pasta existente. Curingas não são permitidos.</param>
    ''' <returns>True se <paramref name="folderSpec"/> for um caminho válido para uma pasta existente, senão False.</returns>
    ''' <exception cref="T:System.ArgumentException"> é Nothing referência ( Nothing no Visual Basic).</exception><filterpriority>2</filterpriority>
    Public Function FolderExists(ByVal folderSpec As String) As Boolean
        ' Directory.Exists returns False for a path that names a file rather than a folder.
        Return IO.Directory.Exists(folderSpec)
    End Function

    ''' <summary>
    ''' Retorna um caminho de arquivo de origem completamente qualificado para um objeto <see cref="T:Scripting.FileSystemObject"/> .
    ''' </summary>
    ''' <param name="path">O caminho do arquivo ou da pasta.</param>
    ''' <returns>Uma string contendo o nome do caminho absoluto para a pasta ou arquivo de origem.</returns>
    ''' <exception cref="T:System.ArgumentNullException">
    ''' Um nome de pasta ou arquivo não é fornecido.
    ''' </exception>
    ''' <filterpriority>2</filterpriority>
    Public Function GetAbsolutePathName(ByVal path As String) As String
        ' A relative path resolves against the process current directory at the moment of the
        ' call, so the result changes when that directory changes. A rooted path does not depend
        ' on it.
        Return My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.CurrentDirectory, path)
    End Function

    ''' <summary>
    ''' Retorna o nome de um arquivo, removendo a extensão da última parte do nome do arquivo.
    ''' </summary>
    ''' <param name="path">O caminho.</param>
    ''' <returns>O nome do arquivo.</returns>
    Public Function GetBaseName(ByVal path As String) As String
        ' Only the last extension is removed, together with the folder part: "C:\x\a.tar.gz" gives
        ' "a.tar".
        Return IO.Path.GetFileNameWithoutExtension(path)
    End Function

    ''' <summary>
    ''' Retorna um objeto Drive correspondente à letra da unidade fornecida.
    ''' </summary>
    ''' <param name="driveSpec">Uma letra de unidade ou um caminho UNC para um compartilhamento.</param>
    ''' <returns>A unidade <see cref="T:Scripting.Drive"/> correspondente.</returns>
    ''' <exception cref="T:System.IO.DirectoryNotFoundException">O valor do parâmetro <paramref name="driveSpec"/> não corresponde a uma unidade local ou remota existente.</exception><exception cref="T:System.ArgumentException">O parâmetro <paramref name="driveSpec"/> é um Nothing referência ( Nothing no Visual Basic) ou uma string de comprimento zero.</exception>
    ''' <filterpriority>2</filterpriority>
    Public Function GetDrive(ByVal driveSpec As String) As VB6Drive
        Return New VB6Drive(driveSpec)
    End Function

    ''' <summary>
    ''' Retorna o nome de uma unidade de <paramref name="path"/>.
    ''' </summary>
    ''' <param name="path">O caminho para o qual o nome da unidade será retornado.</param>
    ''' <returns>Uma string com o valor que representa o caminho de um arquivo, ou uma string de comprimento zero (vbNullString) se o caminho não termina em uma unidade.</returns>
    ''' <exception cref="T:System.ArgumentException">O parâmetro <paramref name="path"/> é um Nothing referência ( Nothing no Visual Basic) ou uma string de comprimento zero.</exception><filterpriority>2</filterpriority>
    Public Function GetDriveName(ByVal path As String) As String
        ' Only the drive-letter form is recognised. "c:\data" gives "C:". A UNC path or a relative
        ' path gives an empty string because its second character is not a colon. Input shorter
        ' than two characters also gives an empty string, and Nothing throws
        ' NullReferenceException.
        If path.Length >= 2 Then
            Dim driveName As String = path.Substring(0, 2)
            Return If(driveName.EndsWith(":"), driveName.ToUpper(), String.Empty)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Retorna o nome de uma extensão de arquivo.
    ''' </summary>
    ''' <param name="path">O caminho.</param>
    ''' <returns>O nome da extensão de um arquivo.</returns>
    Public Function GetExtensionName(ByVal path As String) As String
        Dim extension As String = IO.Path.GetExtension(path)
        ' GetExtension keeps the leading dot, which is removed here: "a.b.txt" gives "txt". The
        ' IsNullOrEmpty check covers a path with no extension and also a Nothing path, for which
        ' GetExtension returns Nothing.
        Return If(String.IsNullOrEmpty(extension), String.Empty, extension.Substring(1))
    End Function

    ''' <summary>
    ''' Retorna um objeto File para um arquivo localizado em um caminho especificado.
    ''' </summary>
    ''' <param name="filePath">O caminho até o arquivo.</param>
    ''' <returns>Um objeto <see cref="T:Scripting.File"/> .</returns>
    ''' <exception cref="T:System.ArgumentException">O valor do parâmetro <paramref name="filePath"/> é um Nothing referência ( Nothing no Visual Basic) ou uma string de comprimento zero.</exception>
    ''' <filterpriority>2</filterpriority>
    Public Function GetFile(ByVal filePath As String) As VB6File
        Return New VB6File(filePath)
    End Function

    ''' <summary>
    ''' Retorna o nome do último componente de um caminho de arquivo, onde as barras invertidas (\) são interpretadas como separadores de caminho.
    ''' </summary>
    ''' <param name="path">O caminho.</param>
    ''' <returns>Uma string contendo o nome de arquivo, se presente em <paramref name="path"/>.</returns>
    ''' <exception cref="T:System.ArgumentException">O parâmetro <paramref name="path"/> é um Nothing referência ( Nothing no Visual Basic) ou uma string de comprimento zero.</exception>
    ''' <filterpriority>2</filterpriority>
    Public Function GetFileName(ByVal path As String) As String
        Return System.IO.Path.GetFileName(path)
    End Function

    ''' <summary>
    ''' Retorna a versão de um arquivo em formato string.
    ''' </summary>
    ''' <param name="fileName">O arquivo.</param>
    ''' <returns>Uma string contendo a versão do arquivo.</returns>
    Public Function GetFileVersion(ByVal fileName As String) As String
        If IO.File.Exists(fileName) Then
            Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(fileName)
            Dim fileVersion As String = String.Format("{0}.{1}.{2}.{3}", version.FileMajorPart, version.FileMinorPart, version.FileBuildPart.ToString(), version.FilePrivatePart.ToString())

            Return If(fileVersion = "0.0.0.0", String.Empty, fileVersion)
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Retorna um objeto Folder correspondente à pasta em um caminho especificado.
    ''' </summary>
    ''' <param name="folderPath">O caminho até a pasta.</param>
    ''' <returns>Um objeto <see cref="T:Scripting.File"/> .</returns>
    ''' <exception cref="T:System.ArgumentException">O parâmetro <paramref name="folderPath"/> é um Nothing referência ( Nothing no Visual Basic) ou uma string de comprimento zero.</exception>
    ''' <filterpriority>2</filterpriority>
    Public Function GetFolder(ByVal folderPath As String) As VB6Folder
        Return New VB6Folder(folderPath)
    End Function

    ''' <summary>
    ''' Retorna o nome do diretório pai do caminho especificado.
    ''' </summary>
    ''' <param name="path">O caminho.</param>
    ''' <returns>Uma string com o caminho do diretório pai do caminho especificado.</returns>
    ''' <exception cref="T:System.ArgumentException">O parâmetro <paramref name="path"/> é um Nothing referência ( Nothing no Visual Basic), contém apenas espaço em branco ou contém um ou mais caracteres inválidos. Caracteres inválidos podem ser consultados utilizando <see cref="M:System.IO.Path.GetInvalidPathChars"/>.-ou-A seqüência de caracteres especificada não contém o nome de um diretório.</exception><filterpriority>1</filterpriority>
    Public Function GetParentFolderName(ByVal path As String) As String
        Return My.Computer.FileSystem.GetParentPath(path)
    End Function

    ''' <summary>
    ''' Retorna uma instância da pasta solicitada.
    ''' </summary>
    ''' <param name="SpecialFolder">Uma constante nomeada pode ser utilizada como o parâmetro <paramref name="SpecialFolder"/>.</param>
    ''' <returns>Um objeto <see cref="T:Scripting.Folder"/> para a pasta especial solicitada.</returns>
    ''' <exception cref="T:System.ArgumentException">O parâmetro <paramref name="SpecialFolder"/> é um Nothing referência ( Nothing no Visual Basic) ou uma string de comprimento zero.</exception>
    ''' <filterpriority>2</filterpriority>
    Public Function GetSpecialFolder(ByVal SpecialFolder As Scripting.SpecialFolderConst) As VB6Folder
        Dim folderPath As String = String.Empty

        Select Case SpecialFolder
            Case Scripting.SpecialFolderConst.WindowsFolder
                ' The Windows folder is taken as the parent of the System folder, for example
                ' "C:\Windows\System32" gives "C:\Windows".
                folderPath = My.Computer.FileSystem.GetParentPath(Environment.GetFolderPath(Environment.SpecialFolder.System))
            Case Scripting.SpecialFolderConst.SystemFolder
                folderPath = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Case Scripting.SpecialFolderConst.TemporaryFolder
                folderPath = My.Computer.FileSystem.SpecialDirectories.Temp
        End Select
        ' A value outside the three handled constants leaves folderPath empty, and building a
        ' DirectoryInfo over an empty path throws ArgumentException.
        Return New VB6Folder(folderPath)
    End Function

    ''' <summary>
    ''' Retorna um objeto StandardStream.
    ''' </summary>
    ''' <param name="standardStreamType">O fluxo solicitado.</param>
    ''' <param name="unicode">Indica se o texto deve ser devolvido como um fluxo Unicode ou ASCII.</param>
    ''' <returns>Um objeto <see cref="T:Scripting.TextStream"/></returns>
    ''' <exception cref="T:System.ArgumentException">O valor do parâmetro <paramref name="standardStreamType"/> não é um valor válido.</exception><filterpriority>2</filterpriority>
    <Obsolete("O método GetStandardStream não é suportado e sempre retorna Nothing. Use a classe System.Console se você está criando uma aplicação Console.")>
    <VB6Annotation(WarningID:=VB6WarningID.FileSystemObject_GetStandardStream)>
    Public Function GetStandardStream(ByVal standardStreamType As Scripting.StandardStreamTypes, Optional ByVal unicode As Boolean = False) As VB6TextStream
        ' This methos and also the StandardStreamTypes aren´t supported and never will be. 
        ' Use System.Console if you are creating a Console application
        Return Nothing
    End Function

    ''' <summary>
    ''' Retorna um nome de arquivo ou de pasta aleatórios usado, por exemplo, para nomear pastas temporárias ou arquivos temporários.
    ''' </summary>
    ''' <returns>Uma string gerada com um nome de pasta ou arquivo.</returns>
    Public Function GetTempName() As String
        ' GetTempFileName creates an empty file in the temp folder to reserve the name. Only the
        ' name is returned, and that file is deleted before returning.
        Dim tempFile As String = System.IO.Path.GetTempFileName()
        System.IO.File.Delete(tempFile)
        Return System.IO.Path.GetFileName(tempFile)
    End Function

    ''' <summary>
    ''' Move um ou mais arquivos de um local para outro.
    ''' </summary>
    ''' <param name="source">O caminho do arquivo ou arquivos a serem movidos. O parâmetro <paramref name="source"/> pode conter curingas na última parte do caminho.</param>
    ''' <param name="destination">O caminho para onde os arquivos serão movidos. O parâmetro <paramref name="destination"/> não deve conter um curinga.</param>
    ''' <exception cref="T:System.ArgumentNullException">
    ''' <para><paramref name="source"/> é uma seqüência vazia.</para>
    ''' </exception>
    Public Sub MoveFile(ByVal [source] As String, ByVal destination As String)
        Dim dir As String = String.Empty
        Dim file As String = String.Empty
        If FsoHelpers.ContainsWildcards([source], dir, file) Then
            Dim files = My.Computer.FileSystem.GetFiles(dir, FileIO.SearchOption.SearchTopLevelOnly, file)

            If files.Count > 0 Then
                For Each item As String In files
                    ' File.Move has no overwrite option. A file of the same name already under
                    ' destination throws IOException, and files moved before it stay moved.
                    IO.File.Move(item, IO.Path.Combine(destination, IO.Path.GetFileName(item)))
                Next item
            Else
                ' A pattern that matches no file raises runtime error 53. In the pattern branch,
                ' destination must be a folder.
                Err.Raise(53)
            End If
        Else
            ' Same destination rule as CopyFile: an existing folder receives the file under its
            ' own name.
            If FsoHelpers.IsFolder(destination) Then
                destination = IO.Path.Combine(destination, IO.Path.GetFileName([source]))
            End If

            IO.File.Move([source], destination)
        End If
    End Sub

    ''' <summary>
    ''' Move uma pasta e seu conteúdo de um local para outro.
    ''' </summary>
    ''' <param name="source">O caminho da pasta ou pastas a serem movidas. O valor do parâmetro <paramref name="source"/> pode conter curingas na última parte do caminho.</param>
    ''' <param name="destination">O caminho para a qual as pastas devem ser movidas. O valor do parâmetro <paramref name="destination"/> não deve conter um curinga.</param>
    Public Sub MoveFolder(ByVal [source] As String, ByVal destination As String)
        Dim dir As String = String.Empty
        Dim folder As String = String.Empty

        If FsoHelpers.ContainsWildcards([source], dir, folder) Then
            Dim folders = My.Computer.FileSystem.GetDirectories(dir, FileIO.SearchOption.SearchTopLevelOnly, folder)

            If folders.Count > 0 Then
                For Each item In folders
                    Dim pathRoot As String = IO.Path.GetPathRoot(item)
                    Dim fileName As String = String.Empty

                    ' Only fileName is used. It is the last segment of the matched folder and
                    ' becomes its name under destination.
                    FsoHelpers.ExtractPathAndFileName(item, pathRoot, fileName)

                    My.Computer.FileSystem.MoveDirectory(item, IO.Path.Combine(destination, fileName))
                Next item
            Else
                ' Same error as CopyFolder when the folder pattern matches nothing.
                Err.Raise(76)
            End If
        Else
            If IO.Directory.Exists(destination) Then
                ' If destination is an existing folder, the source moves inside it and keeps its
                ' last path segment as its name. Otherwise destination becomes the folder's new
                ' full path.
                destination = IO.Path.Combine(destination, (New IO.DirectoryInfo([source])).Name)
            End If
            My.Computer.FileSystem.MoveDirectory([source], destination)
        End If
    End Sub

    ''' <summary>
    ''' Converts an instance into a VB6Variant.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6FileSystemObject) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ''' <summary>
    ''' Converts a VB6Variant into an instance.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6FileSystemObject
        Return VB6Variant.ConvertToType(Of VB6FileSystemObject)(var)
    End Operator

    ''' <summary>
    ''' Abre um arquivo e devolve um objeto <see cref="T:Scripting.TextStream"/> que pode ser utilizado para leitura, gravação ou acréscimo ao arquivo.
    ''' </summary>
    ''' <param name="fileName">O nome do arquivo a ser aberto.</param>
    ''' <param name="ioMode">O modo de entrada/saída a ser usado. Adicionar é permitido somente com o parâmetro <paramref name="ioMode"/> definido como <see cref="F:Scripting.IOMode.ForAppending"/>.</param>
    ''' <param name="create">Indica se um novo arquivo será criado se o valor especificado para o parâmetro <paramref name="fileName"/> não existir.</param>
    ''' <param name="format">O formato do arquivo.</param>
    ''' <returns>Um objeto <see cref="T:Scripting.TextStream"/></returns>
    ''' <exception cref="T:System.ArgumentException">O parâmetro <paramref name="fileName"/> é uma string de comprimento zero (""), contém apenas espaço em branco ou contém um ou mais caracteres inválidos, conforme definido por <see cref="F:System.IO.Path.InvalidPathChars"/>.</exception>
    ''' <exception cref="T:System.FileNotFoundException">O arquivo não existe.</exception><exception cref="T:System.IO.IOException"><para>Um ou mais erros de E/S ocorreram.</para>
    ''' </exception>
    ''' <filterpriority>2</filterpriority>
    Public Function OpenTextFile(ByVal fileName As String, Optional ByVal ioMode As Scripting.IOMode = Scripting.IOMode.ForReading, Optional ByVal create As Boolean = False, Optional ByVal format As Microsoft.VisualBasic.TriState = TriState.False) As VB6TextStream

        ' By default the file is opened for reading, is not created if missing, and uses the
        ' TriState.False format.
        Dim textStream As New VB6TextStream()

        textStream.OpenTextFile(fileName, ioMode, create, format)

        Return textStream
    End Function

    ''' <summary>
    ''' Uma coleção de todas as unidades de computador disponíveis.
    ''' </summary>
    ''' <returns>Um objeto <see cref="T:Scripting.Drives"/> que representa todas as unidades disponíveis para o computador atual.</returns>
    ''' <filterpriority>2</filterpriority>
    Public ReadOnly Property Drives() As VB6Drives
        Get
            ' Created on the first read, and the same object is returned for the rest of this
            ' instance's life.
            If _drives Is Nothing Then
                _drives = New VB6Drives()
            End If

            Return _drives
        End Get
    End Property

End Class
