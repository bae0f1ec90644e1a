' Stand-in for Word automation, Microsoft.Office.Interop.Word (Word is a host program that is not
' available here), with only the members this project calls. Documents.Open takes a document file as
' it is; the stand-in does not read Word's formats, so a document shows no fields or form fields, and
' SaveAs writes the document's bytes as they were opened (it cannot convert between .doc and .docx, and
' says so). There is no COM here: Application carries the ProgId "Word.Application", so CreateObject
' finds it.

Imports System.IO

Namespace Microsoft.Office.Interop.Word

    Public Enum WdFieldType
        wdFieldFormTextInput = 70
    End Enum

    Public Enum WdSaveFormat
        wdFormatDocument
    End Enum

    ''' <summary>The application: its documents.</summary>
    <System.Runtime.InteropServices.ProgId("Word.Application")>
    Public Class Application
        Private ReadOnly m_Documents As New Documents()

        Public ReadOnly Property Documents() As Documents
            Get
                Return m_Documents
            End Get
        End Property

        ''' <summary>The version this stand-in answers for.</summary>
        Public ReadOnly Property Version() As String
            Get
                Return "16.0"
            End Get
        End Property
    End Class

    ''' <summary>The class form of Application, as the interop library offers it.</summary>
    Public Class ApplicationClass
        Inherits Application
    End Class

    ''' <summary>The open documents.</summary>
    Public Class Documents
        ''' <summary>Opens a document file; its content is read whole and the file is not kept open.</summary>
        Public Function Open(ByVal FileName As Object) As Document
            Return New Document(CStr(FileName))
        End Function
    End Class

    ''' <summary>A document, held as the bytes of its file.</summary>
    Public Class Document
        Private ReadOnly m_Data() As Byte
        Private ReadOnly m_Fields As New Fields()
        Private ReadOnly m_FormFields As New FormFields()

        Friend Sub New(ByVal FileName As String)
            m_Data = File.ReadAllBytes(FileName)
        End Sub

        ''' <summary>The fields of the document (none are read here).</summary>
        Public ReadOnly Property Fields() As Fields
            Get
                Return m_Fields
            End Get
        End Property

        ''' <summary>The form fields of the document (none are read here).</summary>
        Public ReadOnly Property FormFields() As FormFields
            Get
                Return m_FormFields
            End Get
        End Property

        ''' <summary>
        ''' Writes the document to a file. Without FileFormat it keeps its own format; wdFormatDocument
        ''' asks for the binary .doc format, which a .docx document cannot be converted to here.
        ''' </summary>
        Public Sub SaveAs(ByVal FileName As Object, Optional ByVal FileFormat As Object = Nothing)
            If FileFormat IsNot Nothing AndAlso Not TypeOf FileFormat Is System.Reflection.Missing _
                AndAlso CInt(FileFormat) = WdSaveFormat.wdFormatDocument AndAlso Not IsBinaryDocument() Then
                Throw New NotSupportedException("This document cannot be converted to the Word 97-2003 (.doc) format here.")
            End If
            File.WriteAllBytes(CStr(FileName), m_Data)
        End Sub

        ''' <summary>Closes the document without saving.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub

        ''' <summary>Whether the bytes are a compound file (the .doc format) rather than a zip package (.docx).</summary>
        Private Function IsBinaryDocument() As Boolean
            Return m_Data.Length >= 4 AndAlso m_Data(0) = &HD0 AndAlso m_Data(1) = &HCF AndAlso m_Data(2) = &H11 AndAlso m_Data(3) = &HE0
        End Function
    End Class

    ''' <summary>The fields of a document, counted from 1.</summary>
    Public Class Fields
        Private ReadOnly m_List As New List(Of Field)

        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As Field
            Return m_List(Index - 1)
        End Function
    End Class

    ''' <summary>A field of a document.</summary>
    Public Class Field
        Private ReadOnly m_Type As WdFieldType

        Public ReadOnly Property Type() As WdFieldType
            Get
                Return m_Type
            End Get
        End Property
    End Class

    ''' <summary>The form fields of a document, by position (from 1) or name.</summary>
    Public Class FormFields
        Private ReadOnly m_List As New List(Of FormField)

        Default Public ReadOnly Property Item(ByVal Index As Object) As FormField
            Get
                If TypeOf Index Is String Then
                    For Each f As FormField In m_List
                        If String.Equals(f.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return f
                    Next
                    Throw New ArgumentException("The document has no form field named " & CStr(Index) & ".")
                End If
                Return m_List(CInt(Index) - 1)
            End Get
        End Property
    End Class

    ''' <summary>A form field: its name and the text it holds.</summary>
    Public Class FormField
        Private m_Name As String = ""
        Private m_Result As String = ""

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal Value As String)
                m_Name = Value
            End Set
        End Property

        Public Property Result() As String
            Get
                Return m_Result
            End Get
            Set(ByVal Value As String)
                m_Result = Value
            End Set
        End Property
    End Class

End Namespace
