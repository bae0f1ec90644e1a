' Stand-in for the document framer ActiveX control (AxDSOFramer.AxFramerControl with its event types and
' DSOFramer.dsoFileCommandType; not available here), with only the members this project calls. The real
' control shows an Office program inside a form; no such program exists here, so this plain control
' shows the name of the open file only. Open takes a file, ActiveDocument is a Word document object
' (see the Word stand-in) for Word files, Save writes the open file's content to a file, and the file
' commands the code switches off are recorded. Nothing is edited here, so IsDirty stays False and
' OnFileCommand is never raised.

Imports System.IO

Namespace DSOFramer

    ''' <summary>The file commands of the framer's menu.</summary>
    Public Enum dsoFileCommandType
        dsoFileNew
        dsoFileOpen
        dsoFileClose
        dsoFileSave
    End Enum

End Namespace

Namespace AxDSOFramer

    ''' <summary>The arguments of OnFileCommand: the command, and whether the control's own handling is cancelled.</summary>
    Public Class _DFramerCtlEvents_OnFileCommandEvent
        Public item As DSOFramer.dsoFileCommandType
        Public cancel As Boolean
    End Class

    Public Delegate Sub _DFramerCtlEvents_OnFileCommandEventHandler(ByVal sender As Object, ByVal e As _DFramerCtlEvents_OnFileCommandEvent)

    ''' <summary>The framer control; here a plain control that names the open file.</summary>
    Public Class AxFramerControl
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Private m_OcxState As System.Windows.Forms.AxHost.State
        Private ReadOnly m_Enabled As New Dictionary(Of DSOFramer.dsoFileCommandType, Boolean)
        Private m_FileName As String
        Private m_Data() As Byte
        Private m_Document As Object

        ''' <summary>Raised when the user picks a file command (never here: there is no menu).</summary>
        Public Event OnFileCommand As _DFramerCtlEvents_OnFileCommandEventHandler

        ''' <summary>The saved state of the ActiveX control; kept as it is.</summary>
        Public Property OcxState() As System.Windows.Forms.AxHost.State
            Get
                Return m_OcxState
            End Get
            Set(ByVal Value As System.Windows.Forms.AxHost.State)
                m_OcxState = Value
            End Set
        End Property

        ''' <summary>Switches a file command of the (absent) menu on or off.</summary>
        Public WriteOnly Property EnableFileCommand(ByVal Item As DSOFramer.dsoFileCommandType) As Boolean
            Set(ByVal Value As Boolean)
                m_Enabled(Item) = Value
            End Set
        End Property

        ''' <summary>Opens a document file; its content is read whole and the file is not kept open.</summary>
        Public Sub Open(ByVal Document As Object, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal ProgId As Object = Nothing,
                        Optional ByVal WebUsername As Object = Nothing, Optional ByVal WebPassword As Object = Nothing)
            Dim FileName As String = CStr(Document)
            m_Data = File.ReadAllBytes(FileName)
            m_FileName = FileName
            Select Case Path.GetExtension(FileName).ToLowerInvariant()
                Case ".doc", ".docx", ".dot", ".dotx", ".rtf"
                    m_Document = New Microsoft.Office.Interop.Word.Application().Documents.Open(FileName)
                Case Else
                    m_Document = Nothing
            End Select
            Invalidate()
        End Sub

        ''' <summary>Writes the open document to a file (to the file it came from when none is given).</summary>
        Public Sub Save(Optional ByVal SaveAsDocument As Object = Nothing, Optional ByVal OverwriteExisting As Object = Nothing,
                        Optional ByVal WebUsername As Object = Nothing, Optional ByVal WebPassword As Object = Nothing)
            If m_Data Is Nothing Then Throw New InvalidOperationException("No document is open.")
            Dim Target As String = If(SaveAsDocument Is Nothing OrElse CStr(SaveAsDocument) = "", m_FileName, CStr(SaveAsDocument))
            If File.Exists(Target) AndAlso OverwriteExisting IsNot Nothing AndAlso Not CBool(OverwriteExisting) Then
                Throw New IOException("The file already exists: " & Target)
            End If
            File.WriteAllBytes(Target, m_Data)
        End Sub

        ''' <summary>Closes the open document.</summary>
        Public Sub Close()
            m_Data = Nothing
            m_FileName = Nothing
            m_Document = Nothing
            Invalidate()
        End Sub

        ''' <summary>Whether the document was changed since it was opened (never here).</summary>
        Public ReadOnly Property IsDirty() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>The document object: a Word document for Word files, otherwise Nothing.</summary>
        Public ReadOnly Property ActiveDocument() As Object
            Get
                Return m_Document
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            If m_FileName Is Nothing Then Return
            System.Windows.Forms.TextRenderer.DrawText(e.Graphics, Path.GetFileName(m_FileName), Font, ClientRectangle, ForeColor,
                System.Windows.Forms.TextFormatFlags.HorizontalCenter Or System.Windows.Forms.TextFormatFlags.VerticalCenter Or System.Windows.Forms.TextFormatFlags.WordBreak)
        End Sub

        Private Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
