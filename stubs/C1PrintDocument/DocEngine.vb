' Stand-in for the ComponentOne print document library C1.C1PrintDocument (not available here): the
' document-engine objects a form's designer code writes into a print preview (C1DocEngine and the
' DocEngine.* settings holders). They only keep what the designer code sets; the preview shows the
' C1PrintDocument or PrintDocument it is given later.
Imports System.Drawing

Namespace C1.C1PrintDocument

    ''' <summary>Texts of the user interface (kept only).</summary>
    Public Class UIStrings
        Public Property Content As String() = New String() {}
    End Class

    ''' <summary>A designer-made document placeholder: a name and the designer's settings.</summary>
    Public Class C1DocEngine
        Public Property DisplayName As String = ""
        Public Property Name As String = ""
        Public Property rnd As DocEngine.Render.Root
        Public Property src As DocEngine.Src.DrawelRoot
        Public Property UIStrings As UIStrings
    End Class

End Namespace

Namespace C1.C1PrintDocument.DocEngine.Render
    Public Class Root
    End Class
End Namespace

Namespace C1.C1PrintDocument.DocEngine.Src.Names
    Public Enum HorzTextAlignment
        Left = 0
        Right = 1
        Center = 2
    End Enum
End Namespace

Namespace C1.C1PrintDocument.DocEngine.Src

    ''' <summary>Border colours per side.</summary>
    Public Class C1DColors
        Public Property Top As Color
        Public Property Bottom As Color
        Public Property Left As Color
        Public Property Right As Color
    End Class

    Public Class Widths
    End Class

    ''' <summary>The settings a designer writes for one element (names as the designer code writes them).</summary>
    Public MustInherit Class Drawel
        Public Property bc As Object
        Public Property bo As Object
        Public Property f As Font
        Public Property hh As Object
        Public Property i As Long
        Public Property ib As Object
        Public Property iba As Object
        Public Property mi As Object
        Public Property n As String
        Public Property oi As Object
        Public Property pa As Object
        Public Property s As Object
        Public Property sp As Object
        Public Property ud As Object
        Public Property ww As Object
        Public Property xx As Object
        Public Property yy As Object
    End Class

    Public Class DrawelText
        Inherits Drawel
        Public Property bl As Integer
        Public Property cb As Color
        Public Property cf As Color
        Public Property gn As String
        Public Property gt As String
        Public Property t As String
        Public Property th As Names.HorzTextAlignment
    End Class

    Public Class DrawelRoot
        Inherits Drawel
        Public Property dct As Object
        Public Property pf As DrawelText
        Public Property ph As DrawelText
        Public Property ps As Object
        Public Property rf As Boolean
    End Class

End Namespace
