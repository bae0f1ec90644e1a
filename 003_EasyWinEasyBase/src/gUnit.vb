Option Strict On

Friend Class gUnit
    Public type As Short ' 1 wie 2 丝 3 椭 4字符串 5 折线 
    Public pen As Pen
    Public rec As Rectangle
    Public DrawString As String
    Public DrawFont As Font
    Public p1, p2 As Point
    Public points As System.Drawing.Drawing2D.GraphicsPath
End Class

Friend Class gCollection
    Inherits CollectionBase

    Public Sub Add()
        ' Every field of this unit is left unset, including pen, font and path.
        MyBase.List.Add(New gUnit)
    End Sub

    Public Sub Add(ByVal gUnit As gUnit)
        MyBase.List.Add(gUnit)
    End Sub

    ''' <summary>
    ''' An out-of-range index removes nothing and shows a message box rather than throwing.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        ' Check to see if there is a Unit at the supplied index.
        If (index > Me.Count - 1) Or (index < 0) Then
            System.Windows.Forms.MessageBox.Show("Index not valid!")
        Else
            MyBase.List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As gUnit
        Get
            ' Unlike Remove, the index is not checked here, so a bad one makes the list throw.
            Return CType(Me.List(index), gUnit)
        End Get
    End Property
End Class

''' <summary>
''' The kind of a shape drawn on a picture in frmImageMgr; the numbers are those of its DrawType.
''' </summary>
Friend Enum gType As Short
    Rectangle = 1
    Ellipse = 2
    StringDraw = 3
    Line = 4
    xPATH = 5
End Enum
