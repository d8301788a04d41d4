' Provides a DataGridView text column whose cells can show an image to the left of their text. The
' column sets the image cell as its template, so the cells it creates are of that type. Setting a
' cell's Image widens the left padding of its style by the image width, so the text starts after
' the image. Paint draws the normal text cell first and then draws the image over its left edge.
Imports System.Drawing.Drawing2D

Namespace Toolbox
Public Class DataGridViewTextAndImageColumn
    Inherits System.Windows.Forms.DataGridViewTextBoxColumn
    ' This column type gives the ability to add an image to a cell.

    Public Sub New()
        MyBase.New()
        ' New rows in this column clone this template cell.
        Me.CellTemplate = New DataGridViewTextAndImageCell()
    End Sub

    Public Overrides Function Clone() As Object
        Return MyBase.Clone()
    End Function
    Private ReadOnly Property ValueCell() As Object
        Get
            Return CellTemplate
        End Get
    End Property
End Class
Public Class DataGridViewTextAndImageCell
    Inherits System.Windows.Forms.DataGridViewTextBoxCell

    Private imageValue As Image
    Public Sub New()
        MyBase.New()
        Image = Nothing
    End Sub
    ''' <summary>
    ''' With no image yet, the new image is used as it is. Otherwise the current and new images are
    ''' passed to CombineImage, and its result replaces the image, so the padding follows the
    ''' combined width.
    ''' </summary>
    Public Sub AddImage(ByVal newImage As Drawing.Image)
        If imageValue Is Nothing Then
            Image = newImage
        Else
            Image = CombineImage(imageValue, newImage)
        End If
    End Sub
    Public Property Image() As Image
        Get
            Return imageValue
        End Get
        Set(ByVal value As Image)
            imageValue = value

            ' Without an image the padding is 1 on each side. A 16-pixel-wide image gives a left
            ' padding of 17.
            If IsNothing(imageValue) Then
                Style.Padding = New Padding(1, 1, 1, 1)
            Else
                Style.Padding = New Padding(1 + imageValue.Width, 1, 1, 1)
            End If
        End Set
    End Property
    Public Overrides Function Clone() As Object
        Dim dataGridViewCell As DataGridViewTextAndImageCell = CType(MyBase.Clone(), DataGridViewTextAndImageCell)
        ' The copy gets a Style of its own (Mono's Clone shares the original's), then setting Image
        ' on it reapplies the padding. Both cells refer to the same Image object.
        dataGridViewCell.Style = New DataGridViewCellStyle(Me.Style)
        dataGridViewCell.Image = Me.Image
        Return dataGridViewCell
    End Function
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle,
                                  ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState,
            value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

        If Not IsNothing(imageValue) Then ' This only happens if image is not nothing, if image is nothing, this is not run
            ' The container saves the graphics state, so EndContainer undoes the clip set next and
            ' later cells paint normally.
            Dim container As GraphicsContainer = graphics.BeginContainer()

            graphics.SetClip(cellBounds)
            Dim imageP As Point = cellBounds.Location

            imageP.X += 2
            ' Centers the image vertically. For a 24-pixel cell and a 16-pixel image the offset is
            ' 12 - 8, so the image is drawn 4 pixels below the top, 2 pixels from the left edge
            ' and unscaled.
            imageP.Y += cellBounds.Height / 2 - Image.Height / 2
            graphics.DrawImageUnscaled(Image, imageP)
            graphics.EndContainer(container)
        End If
    End Sub
    Private ReadOnly Property CellColumn() As DataGridViewTextAndImageColumn
        Get
            Return DirectCast(Me.OwningColumn, DataGridViewTextAndImageColumn)
        End Get
    End Property
End Class

End Namespace
