' Lets the user pick objects from any enumerable collection through the list view on an
' ObjectPickerForm. PopulateItems adds the first column with one row per object and keeps each
' object in the row's Tag. PopulateSubItems then adds more columns, matching rows by position. The
' selection properties read and write those Tags, using the checked state when check boxes are
' shown and the selection otherwise. Populate before showing the form, and call Dispose to release
' it.
Imports System.Windows.Forms

Imports LogViewer

Namespace Toolbox
Public Class SelectObjectsDialog
    Implements IDisposable

    ''' <summary>
    ''' Created in the constructor and set to Nothing by Dispose, so any member used after Dispose
    ''' dereferences Nothing.
    ''' </summary>
    Private mForm As ObjectPickerForm
    Private mForEachCollection As Object
    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub New()
        mForm = New ObjectPickerForm
    End Sub

    Public Property MultiSelect() As Boolean
        Get
            Return MyListView.MultiSelect
        End Get

        Set(ByVal value As Boolean)
            MyListView.MultiSelect = value
        End Set
    End Property

    Public ReadOnly Property MyForm() As Form
        Get
            Return mForm
        End Get
    End Property

    ''' <summary>
    ''' Holds the result set when the form closed, for example after ShowDialog returns.
    ''' </summary>
    Public ReadOnly Property DialogResult() As DialogResult
        Get
            Return MyForm.DialogResult
        End Get
    End Property

    Public Property Title() As String
        Get
            Return MyForm.Text
        End Get

        Set(ByVal value As String)
            MyForm.Text = value
        End Set
    End Property

    Public ReadOnly Property MyListView() As ListView
        Get
            Return mForm.lvObjects
        End Get
    End Property

    ''' <summary>
    ''' PopulateItems
    ''' </summary>
    Public Sub PopulateItems(ByVal forEachCollection As Object, ByVal PropertyName As String, ByVal ColumnHeader As String, Optional ByVal ColWidthRelative As Double = 0.9)
        ' The width is a fraction of the list's current width: a 400 pixel list with the default
        ' 0.9 gives a 360 pixel column.
        MyListView.Columns.Add(ColumnHeader).Width = CInt(MyListView.Width * ColWidthRelative)

        If ColumnHeader = Names.Caption Then
            MyListView.HeaderStyle = ColumnHeaderStyle.None
        End If
        mForEachCollection = forEachCollection

        Dim mItem As System.Windows.Forms.ListViewItem
        For Each obj As Object In forEachCollection
            ' When the property name equals Names.Caption, the object itself is passed to
            ' Items.Add instead of one of its members.
            If PropertyName = Names.Caption Then
                mItem = MyListView.Items.Add(obj)
            Else
                ' Reads a property of that name first. If that throws, it calls a method of that
                ' name, and an exception from the method call escapes to the caller.
                Try
                    mItem = MyListView.Items.Add(CallByName(obj, PropertyName, CallType.Get))
                Catch ex As Exception
                    mItem = MyListView.Items.Add(CallByName(obj, PropertyName, CallType.Method))
                End Try

            End If

            ' The Tag holds the original object, and every selection property returns or compares
            ' these Tags.
            mItem.Tag = obj
        Next

    End Sub

    ''' <summary>
    ''' PopulateSubItems
    ''' </summary>
    ''' <param name="forEachCollection">collection before column added, first index item by first obj in forEachCollection</param>
    ''' <param name="PropertyName">sub-item</param>
    Public Sub PopulateSubItems(ByVal forEachCollection As Object, ByVal PropertyName As String, ByVal ColumnHeader As String, Optional ByVal ColWidthRelative As Double = 0.2)
        mForEachCollection = forEachCollection
        MyListView.Columns.Add(ColumnHeader).Width = CInt(MyListView.Width * ColWidthRelative)

        Dim mItem As System.Windows.Forms.ListViewItem
        For Each obj As Object In forEachCollection
            ' With no initializer, Visual Basic keeps this variable's value between passes, so it
            ' counts 0, 1, 2 and so on. The collection must list its objects in the same order as
            ' in PopulateItems and have no more objects than there are rows, or Items(index)
            ' throws.
            Dim index As Integer
            mItem = MyListView.Items(index)
            If PropertyName = Names.Caption Then
                mItem.SubItems.Add(obj)
            Else
                Try
                    mItem.SubItems.Add(CallByName(obj, PropertyName, CallType.Get))
                Catch ex As Exception
                    mItem.SubItems.Add(CallByName(obj, PropertyName, CallType.Method))
                End Try

            End If
            index += 1
        Next

    End Sub

    Public Sub SelectAll()
        For Each itm As ListViewItem In MyListView.Items
            itm.Selected = True
            If MyListView.CheckBoxes = True Then
                itm.Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks only the first row that matches and leaves other rows as they are. The late-bound =
    ''' comparison is tried first, and if it throws for a type, the rows are compared by reference.
    ''' </summary>
    Public Sub AddSelectedItem(ByVal item As Object)
        For Each itm As ListViewItem In MyListView.Items
            Try
                If itm.Tag = item Then
                    itm.Selected = True

                    If MyListView.CheckBoxes = True Then
                        itm.Checked = True
                    End If

                    Exit Sub
                End If
            Catch ex As Exception
                Try
                    If itm.Tag Is item Then
                        itm.Selected = True
                        If MyListView.CheckBoxes = True Then
                            itm.Checked = True
                        End If
                        Exit Sub
                    End If

                Catch

                End Try


            End Try

        Next
    End Sub

    ''' <summary>
    ''' Returns a new one-based Collection, which is empty when nothing is chosen. With check boxes
    ''' shown, only checked rows count, whatever is selected.
    ''' </summary>
    Public Property SelectItems() As Collection
        Get
            Dim mCol As Collection = New Microsoft.VisualBasic.Collection
            If MyListView.CheckBoxes = True Then
                For Each itm As System.Windows.Forms.ListViewItem In MyListView.Items
                    If itm.Checked = True Then
                        mCol.Add(itm.Tag)
                    End If
                Next
            ElseIf MyListView.SelectedItems.Count Then
                For Each itm As System.Windows.Forms.ListViewItem In MyListView.SelectedItems
                    mCol.Add(itm.Tag)
                Next
            End If
            Return mCol
        End Get
        Set(ByVal value As Collection)
            ' Adds to the current state and never clears earlier selections or checks. Exit For
            ' leaves only the inner loop, so each row is matched against the value list once, and
            ' one value can mark several equal rows.
            For Each itm As System.Windows.Forms.ListViewItem In MyListView.Items
                For Each obj As Object In value
                    Try
                        If itm.Tag = obj Then
                            itm.Selected = True

                            If MyListView.CheckBoxes = True Then
                                itm.Checked = True
                            End If

                            Exit For
                        End If
                    Catch ex As Exception
                        Try
                            If itm.Tag Is obj Then
                                itm.Selected = True
                                If MyListView.CheckBoxes = True Then
                                    itm.Checked = True
                                End If
                                Exit For
                            End If

                        Catch

                        End Try
                    End Try
                Next
            Next

        End Set
    End Property

    Public Property SelectItem() As Object
        Get
            If MyListView.SelectedItems.Count = 0 Then
                Return Nothing
            End If
            ' With MultiSelect on, only the first selected row's object is returned.
            Return MyListView.SelectedItems.Item(0).Tag
        End Get
        Set(ByVal value As Object)
            For Each itm As System.Windows.Forms.ListViewItem In MyListView.Items
                ' Values that = cannot compare are compared by identity. Check boxes are left
                ' unchanged.
                Dim same As Boolean
                Try
                    same = itm.Tag = value
                Catch ex As Exception
                    same = itm.Tag Is value
                End Try
                If same Then
                    itm.Selected = True
                    ' Stops at the first match, and rows selected earlier stay selected.
                    Exit Property
                End If
            Next
        End Set
    End Property

    Public Sub Show()
        mForm.Show()
    End Sub

    ''' <summary>
    ''' Show is modeless and returns at once, while ShowDialog blocks until the form closes and
    ''' returns its result.
    ''' </summary>
    Public Function ShowDialog() As DialogResult
        Return mForm.ShowDialog()
    End Function


    ''' <summary>
    ''' Disposes the picker form and drops the references.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes repeated Dispose calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                mForEachCollection = Nothing
                mForm.Dispose()
                mForm = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class
End Namespace
