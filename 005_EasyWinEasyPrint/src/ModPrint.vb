' Collects the controls of a form-like container into an array of records holding each control and
' its position, for later printing. GetPrintObjects walks the container held in PrintContainer,
' flattens panels into their children with coordinates relative to the container, and sorts the
' result from top to bottom. GetPrintObjectsOfGrid sets PrintContainer itself and keeps only the
' first grid it finds. Both publish their result through PrintObject, which stays Nothing when no
' control qualifies, and all state lives in shared module fields that each call overwrites.
#Region " Namespace Imports "
Imports System.Reflection
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports C1.C1Excel
Imports Easy.Data
Imports Easy.Win.Input


Imports Easy.Constants
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report
Imports C1.Win.C1Command
Imports System.XML
#End Region

Imports Easy.Data.PivoTable
Imports Easy.Win.EasyWhere
Imports Easy.Win.Common
Imports Easy.Win.EasyGrid
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Module ModPrint

    Public EasyFc As New EasyFC
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere
    Public BatchPrint As Boolean
    Public BatchPrintFirstPCS As Boolean = True
    Public BatchPCS As Integer
    Public BatchPCS_g As Integer
    Public PrinterList As New Collection

    Public WithEvents doc As C1.C1PrintDocument.C1PrintDocument
    Public WithEvents C1Report As C1Report

    Public PrintObject As Object

    ''' <summary>
    ''' Rebuilt on every call and grown one slot at a time with ReDim Preserve, so its length equals
    ''' the number of accepted controls.
    ''' </summary>
    Private PrintObjects() As StruObjInfo
    ''' <summary>
    ''' Filled only in the PrintHideObject branch of GetPrintObjects, with listed control types
    ''' whose DB_Visible is not positive.
    ''' </summary>
    Private PrintObjects_UnPrint() As StruObjInfo

    Friend PrintID As String
    Friend PrintTypeID As PrintTemplateTypeEnum
    Friend ParentID, FormatID, AttachPrintID As String
    Friend FormatedDataWindow As Object

    Public PrintInfo As PrintInfo
    Public ColInfoList As InfoList
    Public GridInfoList As InfoList
    Public SingleRow As Boolean
    Public SingleRows As Integer = 1
    Public PrintCopies As Integer = 1
    Public NotSelectPrinters As Boolean

    Private OffsetLeft As Integer, OffsetTop As Integer
    Private FirstMarginTop As Integer, FirstMarginLeft As Integer
    Private LastBlockY As Integer, PageHeight As Integer
    Private PageOffset As Integer, PageH As Integer
    Private ScrollX As Integer, ScrollY As Integer
    ''' <summary>
    ''' Typed Object, so Controls, DB_Visible, Top and Left are resolved at run time.
    ''' GetPrintObjects reads it without assigning it, so it must already be set, for example by
    ''' GetPrintObjectsOfGrid.
    ''' </summary>
    Private PrintContainer As Object
    Private PageFooterHeight As Integer, PageHeaderHeight As Integer
    Private CurrentX As Integer, CurrentY As Integer

    Public PrinterNameSendTo As String
    Public Parameters As ParameterCollection
    Dim PrinterSettingsDlg As PrintDialog

    Friend Print As Boolean

    Private MarginLeft As Integer
    Private MarginTop As Integer
    Private MarginRight As Integer
    Private MarginBottom As Integer

    ''' <summary>
    ''' With PrintHideObject set, listed control types are chosen by DB_Visible &gt; 0 and unlisted
    ''' types are kept as they are. Otherwise, top-level controls and panel children are chosen by
    ''' Visible.
    ''' </summary>
    Public Sub GetPrintObjects(ByVal PrintHideObject As Boolean)
        Dim i, n As Integer
        ' Clearing first means entries from an earlier container cannot survive, and the first
        ' ReDim Preserve then creates a fresh array.
        PrintObjects = Nothing

        For Each objk As Object In PrintContainer.Controls
            If PrintHideObject Then
                Select Case True
                    Case TypeOf objk Is EasyTextBox, TypeOf objk Is EasyDatePicker, TypeOf objk Is EasyCheckBox, TypeOf objk Is EasyComboBox, TypeOf objk Is EasyRadioButton,
                         TypeOf objk Is EasyGrid, TypeOf objk Is EasyImage, TypeOf objk Is EasyLabel, TypeOf objk Is Line, TypeOf objk Is BarCode
                        ' Listed controls that fail this test are recorded in PrintObjects_UnPrint
                        ' instead of being dropped.
                        If objk.DB_Visible > 0 Then
                            ReDim Preserve PrintObjects(n)
                            With PrintObjects(n)
                                .obj = objk
                                .Top = objk.Top
                                .Left = objk.Left
                            End With
                            n += 1
                        Else
                            ReDim Preserve PrintObjects_UnPrint(i)
                            With PrintObjects_UnPrint(i)
                                .obj = objk
                                .Top = objk.Top
                                .Left = objk.Left
                            End With
                            i += 1
                        End If
                    Case TypeOf objk Is Easy.Win.Input.Panel
                        ' The panel itself is never recorded, only its qualifying children. A
                        ' panel with DB_Visible not positive drops all of its children, whatever
                        ' their own flags say.
                        If objk.DB_Visible > 0 Then
                            For k = 0 To objk.Controls.Count - 1
                                Dim m = objk.Controls(k)
                                Select Case True
                                    Case TypeOf m Is EasyTextBox, TypeOf m Is EasyDatePicker, TypeOf m Is EasyCheckBox, TypeOf m Is EasyComboBox, TypeOf m Is EasyRadioButton,
                                         TypeOf m Is EasyGrid, TypeOf m Is EasyImage, TypeOf m Is EasyLabel, TypeOf m Is Line, TypeOf m Is BarCode
                                        If m.DB_Visible > 0 Then
                                            ReDim Preserve PrintObjects(n)
                                            With PrintObjects(n)
                                                .obj = m
                                                ' Child coordinates are relative to the panel, so
                                                ' the panel's offset is added. A panel at Top 100
                                                ' holding a child at Top 20 gives 120, which matches
                                                ' the frame used for top-level controls.
                                                .Top = m.Parent.Top + m.Top
                                                .Left = m.Parent.Left + m.Left
                                            End With
                                            n += 1
                                        End If
                                End Select

                            Next
                        End If
                    ' Control types outside the list are kept in this branch with no visibility
                    ' check at all.
                    Case Else
                        ReDim Preserve PrintObjects(n)
                        With PrintObjects(n)
                            .obj = objk
                            .Top = objk.Top
                            .Left = objk.Left
                        End With
                        n += 1
                End Select
            Else
                If objk.Visible Then
                    Select Case True
                        Case TypeOf objk Is Easy.Win.Input.Panel
                            For k = 0 To objk.Controls.Count - 1
                                Dim m = objk.Controls(k)
                                ' Here panel children of any type are kept when they are visible,
                                ' with the same offset added as above.
                                If m.Visible Then
                                    ReDim Preserve PrintObjects(n)
                                    With PrintObjects(n)
                                        .obj = m
                                        .Top = m.Parent.Top + m.Top
                                        .Left = m.Parent.Left + m.Left
                                    End With
                                    n += 1
                                End If
                            Next
                        Case Else
                            ReDim Preserve PrintObjects(n)
                            With PrintObjects(n)
                                .obj = objk
                                .Top = objk.Top
                                .Left = objk.Left
                            End With
                            n += 1
                    End Select
                End If
            End If
        Next  'objk

        '按位置排序
        For i = 0 To n - 1
            ' An exchange sort in ascending Top order. Tops 50, 10, 30 become 10, 50, 30 after the
            ' first pass and 10, 30, 50 after the second. Controls that share a Top may change
            ' their relative order.
            For j = i + 1 To n - 1
                If PrintObjects(i).Top > PrintObjects(j).Top Then
                    Dim obj As StruObjInfo
                    obj = PrintObjects(i)
                    PrintObjects(i) = PrintObjects(j)
                    PrintObjects(j) = obj
                End If
            Next j
        Next i

        ' PrintObject refers to the same array, and it stays Nothing when n is 0.
        PrintObject = PrintObjects
    End Sub

    ''' <summary>
    ''' Points PrintContainer at the given container and looks only at the first EasyGrid among its
    ''' direct children. If that grid passes DB_Visible &gt; 0 or Visible, as PrintHideObject
    ''' selects, it is stored as the sole entry.
    ''' </summary>
    Public Sub GetPrintObjectsOfGrid(ByVal FormatedDataContainer As Object, Optional ByVal PrintHideObject As Boolean = False)
        PrintObjects = Nothing
        PrintContainer = FormatedDataContainer
        For Each objk As Object In PrintContainer.Controls

            Select Case True
                Case TypeOf objk Is EasyGrid
                    If PrintHideObject Then
                        If objk.DB_Visible > 0 Then
                            ' Only index 0 is ever written, so the array holds at most one record.
                            ReDim Preserve PrintObjects(0)
                            With PrintObjects(0)
                                .obj = objk
                                .Top = objk.Top
                                .Left = objk.Left
                            End With
                        End If
                    Else
                        If objk.Visible Then
                            ReDim Preserve PrintObjects(0)
                            With PrintObjects(0)
                                .obj = objk
                                .Top = objk.Top
                                .Left = objk.Left
                            End With
                        End If
                    End If
                    ' The loop ends at the first grid whether or not that grid was stored. A
                    ' hidden first grid therefore leaves PrintObjects Nothing even when a later
                    ' grid is visible.
                    Exit For
            End Select

        Next  'objk

        ' Callers reading PrintObject get either a one-element array or Nothing.
        PrintObject = PrintObjects
    End Sub

End Module
