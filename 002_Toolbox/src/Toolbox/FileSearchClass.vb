' Collects the files and subfolders under a starting folder that match semicolon-separated masks,
' optionally descending into matching subfolders. The public Search overloads settle the base
' folder and masks, then hand off to the private recursive Search, which fills the Files and
' Directories lists. Every folder visit pumps the UI message loop, reads
' MessageBoxX.mProgBar.CancelClicked and advances the shared progress bar one step. A progress bar
' therefore has to be started through MessageBoxX.StartProgressionBarX before searching, or the
' cancel check fails and the folder is reported as an error.
Imports System.Collections.Specialized
Imports System.IO

Namespace Toolbox
Public Class FileSearchClass
    ''' <summary>
    ''' Used as the file mask when the caller passes no usable mask.
    ''' </summary>
    Private Const AllFilesMask As String = "*.*"
    Private Const AllDirectoriesMask As String = "*"
    Private _initialDirectory As DirectoryInfo
    Private _directoryMask As StringCollection
    Private _fileMask As StringCollection
    Private _recursive As Boolean
    ''' <summary>
    ''' Holds DirectoryInfo objects from every searched folder, while _files holds the FileInfo
    ''' objects returned by GetFiles.
    ''' </summary>
    Private _directories As ArrayList
    Private _files As ArrayList
    ' constructors

    Public Sub New()
        _directories = New ArrayList()
        _files = New ArrayList()
    End Sub

    Public Sub New(ByVal BaseDirectory As String)
        Me.New(New DirectoryInfo(BaseDirectory))
    End Sub

    Public Sub New(ByVal InitialDirectory As DirectoryInfo)
        _directories = New ArrayList()
        _files = New ArrayList()
        _initialDirectory = InitialDirectory
    End Sub
    ' public properties
    Public Property InitialDirectory() As DirectoryInfo
        Get
            Return _initialDirectory
        End Get
        Set(ByVal Value As DirectoryInfo)
            _initialDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' The public Search always overwrites this and FileMask from its own arguments, so values set
    ''' here beforehand do not affect the next search.
    ''' </summary>
    Public Property DirectoryMask() As StringCollection
        Get
            Return _directoryMask
        End Get
        Set(ByVal Value As StringCollection)
            _directoryMask = Value
        End Set
    End Property

    Public Property FileMask() As StringCollection
        Get
            Return _fileMask
        End Get
        Set(ByVal Value As StringCollection)
            _fileMask = Value
        End Set
    End Property

    Public Property Recursive() As Boolean
        Get
            Return _recursive
        End Get
        Set(ByVal Value As Boolean)
            _recursive = Value
        End Set
    End Property

    Public ReadOnly Property Directories() As ArrayList
        Get
            Return _directories
        End Get
    End Property

    Public ReadOnly Property Files() As ArrayList
        Get
            Return _files
        End Get
    End Property
    ' public method

    Public Sub Search(ByVal InitalDirectory As String, Optional ByVal FileMask As String = Nothing, Optional ByVal DirectoryMask As String = Nothing, Optional ByVal Recursive As Boolean = True)
        ' Wraps the path in a DirectoryInfo and forwards the other arguments unchanged.
        Me.Search(New DirectoryInfo(InitalDirectory), FileMask, DirectoryMask, Recursive)
    End Sub
    ''' <summary>
    ''' Each call replaces Files and Directories with new lists, so a list taken from an earlier
    ''' call keeps its old results. An empty mask, or semicolons alone, means every file ("*.*") or
    ''' every subfolder ("*").
    ''' Throws ArgumentException if no directory was given here or before.
    ''' </summary>
    Public Sub Search(Optional ByVal InitalDirectory As DirectoryInfo = Nothing, Optional ByVal FileMask As String = Nothing, Optional ByVal DirectoryMask As String = Nothing, Optional ByVal Recursive As Boolean = True)
        ' reset collections
        _files = New ArrayList()
        _directories = New ArrayList()
        ' set recursive
        _recursive = Recursive
        ' make sure that we have a
        ' base directory to work from
        If Not IsNothing(InitalDirectory) Then
            ' A directory given here also replaces the stored one, so later calls without a
            ' directory reuse it.
            _initialDirectory = InitalDirectory
        End If

        If IsNothing(_initialDirectory) Then
            Throw New ArgumentException("Initial Directory must be set", "InitialDirectory")
        End If
        ' set filemask
        If IsNothing(SplitMask(FileMask)) Then
            _fileMask = New StringCollection()
            _fileMask.Add(AllFilesMask)
        Else
            _fileMask = SplitMask(FileMask)
        End If
        ' set directory mask
        If IsNothing(SplitMask(DirectoryMask)) Then
            _directoryMask = New StringCollection()
            _directoryMask.Add(AllDirectoriesMask)
        Else
            _directoryMask = SplitMask(DirectoryMask)
        End If
        ' perform search
        Search(_initialDirectory)
    End Sub
    ' private helper methods

    Private Sub Search(ByVal dir As DirectoryInfo)
        Try
            ' Lets a Cancel click be processed before this folder is scanned, so cancelling stops
            ' the walk at the next folder entered.
            Application.DoEvents()
            If MessageBoxX.mProgBar.CancelClicked Then Exit Sub

            ' search for files in current directory
            ' matching file mask(s)
            Try
                Dim mask As String
                ' Each mask is queried separately, so a file matching two masks is added twice.
                ' For example, with "*.txt;a*" the file "a.txt" appears twice.
                For Each mask In _fileMask
                    _files.AddRange(dir.GetFiles(mask))
                Next
            Catch exc As UnauthorizedAccessException
                ' ignore
            Catch ex2 As Exception
            End Try

            ' One progress step is counted per folder visited, after its files are read.
            MessageBoxX.NextStepForward()
            ' process each directory
            Try
                ' Holds only this folder's matches for recursion, while _directories accumulates
                ' across the whole tree.
                Dim resultDirs As New ArrayList()

                Dim mask As String
                Try
                    For Each mask In _directoryMask
                        ' The directory mask also decides which folders are descended into, so a
                        ' subfolder that does not match is neither listed nor searched.
                        Dim found As DirectoryInfo() = dir.GetDirectories(mask)
                        resultDirs.AddRange(found)
                        _directories.AddRange(found)
                    Next
                Catch exc As UnauthorizedAccessException
                    ' ignore
                Catch ex2 As Exception
                End Try
                If _recursive Then
                    For Each d As DirectoryInfo In resultDirs
                        Try
                            ' Recycle bin folders are skipped wherever that name appears in the
                            ' full path, in any letter case.
                            If Not d.FullName.ToUpper.Contains("$RECYCLE.BIN") Then Search(d)
                        Catch exc As UnauthorizedAccessException
                            ' ignore
                        Catch ex2 As Exception
                        End Try
                    Next
                End If
            Catch exc As UnauthorizedAccessException
                ' ignore
            End Try

            Application.DoEvents()
            ' A second cancel check after the subtree lets a cancel raised deeper in the walk end
            ' this level too.
            If MessageBoxX.mProgBar.CancelClicked Then Exit Sub
        Catch ex As Exception
            ' Any other failure in this folder is shown in a message box, and the caller's loop
            ' continues with the next sibling folder.
            MsgBox("Error searching in path " & ex.Message & " " & dir.FullName,,)
        End Try
    End Sub

    Private Shared Function SplitMask(ByVal mask As String) As StringCollection
        If IsNothing(mask) Then Return Nothing
        '
        mask = mask.Trim(";")
        If mask.Length = 0 Then Return Nothing
        '
        Dim coll As New StringCollection()
        coll.AddRange(mask.Split(";"))
        Return coll

    End Function
End Class
End Namespace
