' Sets the visibility of each control in a DataWindow, and the enabled state of buttons, from
' settings stored on each control. A numeric DB_Visible code gives a base flag, and an optional
' expression evaluated by GetBaseItemExpressionValue against the same window is then ANDed with
' it. Grids apply this rule to themselves and again to every column. Buttons that end up visible
' get Enabled from DB_Enabled and DB_EnabledExpress the same way. Docking tabs and unlisted
' control types are left untouched.
#Region " Imports "

Imports System.Reflection

Imports Easy.Win.EasyBase
Imports Easy.Win.Input
Imports Easy.Win.DB
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyWhere

#End Region

Partial Module ModDW

#Region " Public Sub SetVisible(ByVal dw As DataWindow, Optional ByVal OperateMode As OperateModeEnum = OperateModeEnum.Brow) "

    ''' <summary>
    ''' OperateMode defaults to browse mode, so items with code 2 stay hidden unless the caller
    ''' passes another mode.
    ''' </summary>
    Public Sub SetVisible(ByVal dw As DataWindow, Optional ByVal OperateMode As OperateModeEnum = OperateModeEnum.Brow)

        For Each Item In dw.ControlsX

            ' It has no initializer, so in VB it is not reset on each pass: a DB_Visible code
            ' other than 0, 1 or 2 leaves the value from the previous control.
            Dim flg As Boolean

            Select Case True

                Case TypeOf (Item) Is EasyTextBox, TypeOf (Item) Is EasyComboBox, _
                    TypeOf (Item) Is EasyDatePicker, TypeOf (Item) Is EasyCheckBox, _
                    TypeOf (Item) Is EasyRadioButton, TypeOf (Item) Is EasyNumericBox, _
                    TypeOf (Item) Is EasyImage, TypeOf (Item) Is EasyLabel, _
                    TypeOf (Item) Is Easy.Win.Input.Line, TypeOf (Item) Is EasyDocument, _
                    TypeOf (Item) Is EasyColor, TypeOf (Item) Is Easy.Win.Input.Panel, _
                    TypeOf (Item) Is Easy.Win.Input.GroupBox, TypeOf (Item) Is Easy.Win.Input.TabControl, _
                    TypeOf (Item) Is Easy.Win.Input.SplitContainer, TypeOf (Item) Is Easy.Win.Input.BarCode, _
                    TypeOf (Item) Is Easy.Win.Input.BarCode2

                    Select Case Item.DB_Visible
                        Case 0 : flg = False
                        Case 1 : flg = True
                        ' Code 2 depends on mode. For example, browse mode gives False, and any
                        ' other mode gives True.
                        Case 2 : If OperateMode = OperateModeEnum.Brow Then flg = False Else flg = True
                    End Select

                    If Not Item.DB_VisibleExpress = "" Then
                        ' If the expression throws, the error is swallowed and flg keeps its
                        ' code-based value. The expression can only hide an item, never show one
                        ' the code hid.
                        Try
                            flg = flg AndAlso GetBaseItemExpressionValue(dw, Item.DB_VisibleExpress)
                        Catch : End Try
                    End If

                    Item.Visible = flg

                Case TypeOf (Item) Is EasyGrid

                    Select Case Item.DB_Visible
                        Case 0 : flg = False
                        Case 1 : flg = True
                        Case 2 : If OperateMode = OperateModeEnum.Brow Then flg = False Else flg = True
                    End Select

                    If Not Item.DB_VisibleExpress = "" Then
                        Try
                            flg = flg AndAlso GetBaseItemExpressionValue(dw, Item.DB_VisibleExpress)
                        Catch : End Try
                    End If

                    ' The grid's own flag is applied before the loop reuses flg for each column.
                    Item.Visible = flg

                    For i As Integer = 0 To Item.Cols.Count - 1
                        Select Case Item.Cols(i).DB_Visible
                            Case 0 : flg = False
                            Case 1 : flg = True
                            Case 2 : If OperateMode = OperateModeEnum.Brow Then flg = False Else flg = True
                        End Select

                        If Not Item.Cols(i).DB_VisibleExpress = "" Then
                            Try
                                ' This gives the same result as the AndAlso form used elsewhere,
                                ' but it maps the expression result explicitly to True or False.
                                flg = If(flg, If(GetBaseItemExpressionValue(dw, Item.Cols(i).DB_VisibleExpress), True, False), False)
                            Catch : End Try
                        End If

                        Item.Cols(i).Visible = flg

                    Next

                Case TypeOf (Item) Is Easy.Win.Input.Button

                    Select Case Item.DB_Visible
                        Case 0 : flg = False
                        Case 1 : flg = True
                        Case 2 : If OperateMode = OperateModeEnum.Brow Then flg = False Else flg = True
                    End Select

                    If Not Item.DB_VisibleExpress = "" Then
                        Try
                            flg = flg AndAlso GetBaseItemExpressionValue(dw, Item.DB_VisibleExpress)
                        Catch : End Try
                    End If

                    Item.Visible = flg

                    ' Enabled is evaluated only for visible buttons. A hidden button keeps
                    ' whatever Enabled state it already had.
                    If flg Then

                        Select Case Item.DB_Enabled
                            Case 0 : flg = False
                            Case 1 : flg = True
                            Case 2 : If OperateMode = OperateModeEnum.Brow Then flg = False Else flg = True
                        End Select

                        If Not Item.DB_EnabledExpress = "" Then
                            Try
                                flg = flg AndAlso GetBaseItemExpressionValue(dw, Item.DB_EnabledExpress)
                            Catch : End Try
                        End If

                        Item.Enabled = flg

                    End If

                ' Docking tabs are matched here so they are neither shown nor hidden by this
                ' method.
                Case TypeOf (Item) Is C1.Win.C1Command.C1DockingTab

            End Select

        Next

    End Sub

#End Region

End Module
