Namespace Toolbox
Public Class LogTexts
    Public Title As String = "Logs"
    Private _Texts As New Collection

    Private ColHeader1 As String
    Private ColHeader2 As String

    Public Sub New(Optional ColHeader1 As String = "Logs", Optional ColHeader2 As String = "Status")
        Me.ColHeader1 = ColHeader1
        Me.ColHeader2 = ColHeader2
    End Sub

    ''' <summary>
    ''' Add a new blank new LogText to this LogTexts
    ''' </summary>
    ''' <param name="iTitle">The Title</param>
    ''' <param name="iStatus">Status of the process from logs can be nothing. This text have limited space compare to title, considet using titles for longer  LogTexts</param>
    Public Function Add(ByVal iTitle As String, Optional ByVal iStatus As String = "", Optional ByVal Headlined As Boolean = False) As LogText
        ' Entries keep insertion order, so Current returns the latest one.
        Dim lt As LogText = New LogText(iTitle, iStatus)
        lt.Headlined = Headlined
        _Texts.Add(lt)
        Return lt

    End Function

    Public Function Count() As Integer
        Return _Texts.Count
    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As LogText
        Get
            ' The VB Collection is 1-based while index is 0-based, so index 0 is the first entry
            ' added.
            Item = _Texts(index + 1)
        End Get
    End Property

    ''' <summary>
    ''' Returns "Current" log  text added
    ''' </summary>
    Public ReadOnly Property Current As LogText
        Get
            ' Returns the entry added last. On an empty list the Collection lookup throws.
            Current = _Texts(Count)
        End Get
    End Property

    ''' <summary>
    ''' Creates and returns a DialogForm which shows all LogTexts stored in this LogTexts
    ''' </summary>
    ''' <param name="NewTitle">Sets a new title for the form if not ""</param>
    ''' <param name="EnableSaveAs">Sets if the dialogform should allow to the user to Save the content</param>
    ''' <returns></returns>
    Public Function DisplayForm(Optional NewTitle As String = "", Optional EnableSaveAs As Boolean = False) As Form
        If Commons1.IsActivated = False Then Return Nothing
        Dim lts As New LogViewer.LogViewerForm
        ' NewTitle is kept in Title, so later calls reuse it.
        If NewTitle <> "" Then Title = NewTitle
        lts.Text = Title
        ' An empty ColHeader1 hides both headers, and ColHeader2 is then ignored.
        If ColHeader1 = "" Then
            lts.LvLogs.HeaderStyle = ColumnHeaderStyle.None
        Else
            lts.LvLogs.Columns.Item(0).Text = ColHeader1
            lts.LvLogs.Columns.Item(1).Text = ColHeader2
        End If
        lts.ShowLogs(Me, EnableSaveAs)

        Return lts
    End Function

    ''' <summary>
    ''' Creates and display a dialogform which shows all LogTexts stored in this LogTexts
    ''' </summary>
    ''' <param name="NewTitle">Sets a new title for the form if not ""</param>
    ''' <param name="EnableSaveAs">Sets if the dialogform should allow to the user to Save the content</param>
    Public Sub Show(Optional NewTitle As String = "", Optional EnableSaveAs As Boolean = False)
        ' Checked here because DisplayForm returns Nothing when not activated, and calling
        ' ShowDialog on that would fail.
        If Commons1.IsActivated = False Then Exit Sub
        If Not Commons1.suppressedUI Then
            Using viewer As Form = DisplayForm(NewTitle, EnableSaveAs)
                viewer.ShowDialog()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Saves log texts as an XML file of LogText elements: title, status, headline flag and content.
    ''' With Append the entries are added to those already in the file.
    ''' </summary>
    ''' <param name="FilePath">FilePath</param>
    Public Sub SaveAs(ByVal FilePath As String, Optional Append As Boolean = False)
        Dim doc As XDocument = <?xml version="1.0" encoding="utf-8"?><LogTexts/>
        If Append AndAlso IO.File.Exists(FilePath) Then doc = XDocument.Load(FilePath)
        For i As Integer = 0 To Count() - 1
            With Item(i)
                doc.Root.Add(<LogText Title=<%= .Title %> Status=<%= .Status %> Headlined=<%= .Headlined %>><%= .Content %></LogText>)
            End With
        Next
        ' Entitized line breaks come back as written, CR included.
        Using writer = Xml.XmlWriter.Create(FilePath, New Xml.XmlWriterSettings With {.Indent = True, .NewLineHandling = Xml.NewLineHandling.Entitize})
            doc.Save(writer)
        End Using
    End Sub

    ''' <summary>
    ''' Open Logtexts from a save: adds the entries that SaveAs wrote to this LogTexts
    ''' </summary>
    ''' <param name="FilePath">FilePath</param>
    Public Sub OpenFrom(ByVal FilePath As String)
        For Each saved As XElement In XDocument.Load(FilePath).Root.<LogText>
            Add(saved.@Title, saved.@Status, CBool(saved.@Headlined)).Content = saved.Value
        Next
    End Sub

End Class

Public Class LogText
    Public Title As String
    Public Status As String
    Public Headlined As Boolean

    Private LogContent As New System.Text.StringBuilder

    Public errorCount As Integer = 0

    ''' <summary>
    ''' Friend, so outside code gets entries only through LogTexts.Add.
    ''' </summary>
    Friend Sub New(ByVal iTitle As String, Optional ByVal iStatus As String = "")
        Title = iTitle
        Status = iStatus
    End Sub

    Public Property Content As String
        Get
            Return LogContent.ToString
        End Get
        Set(value As String)
            ' Setting Content replaces everything written so far.
            LogContent.Clear()
            LogContent.Append(value)
        End Set
    End Property

    Public Sub AddSectionBreak()
        ' The break already starts and ends with a line break, and AppendLine adds one more,
        ' leaving a blank line after it.
        LogContent.AppendLine(Commons1.LogTextSectionBreak)

    End Sub
    ''' <summary>
    ''' Add new text content to Logtext
    ''' </summary>
    ''' <param name="NewText">New Content (a line gets added in ther end of the text before new content)</param>
    Public Sub AddContent(ByVal NewText As String, Optional ByVal AddTime As Boolean = False)
        If AddTime Then
            ' The time stamp goes on its own line above NewText.
            LogContent.AppendLine(TimeOfDay.ToShortTimeString + " on " + DateString())
        End If

        LogContent.AppendLine(NewText)
    End Sub

    ''' <summary>
    ''' Insert new text content at the start of Logtext
    ''' </summary>
    ''' <param name="NewText">New Content (inserted before the existing text)</param>
    Public Sub InsertContentAtStart(ByVal NewText As String, Optional ByVal AddTime As Boolean = False)
        If AddTime Then
            LogContent.Insert(0, TimeOfDay.ToShortTimeString + " on " + DateString() + " | " + NewText)
        Else
            ' No line break is added, so NewText must end with one to stay on its own line.
            LogContent.Insert(0, NewText)
        End If
    End Sub


End Class

End Namespace
