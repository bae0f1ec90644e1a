' Relays each EasyGrid event hosted by the DataWindow to a matching public DataWindow event. Every
' handler wraps the grid and its position data in a Grid* argument object, labelling it with the
' grid's Name, or its UpdateTableName when Name is empty. For cancelable events, the subscriber's
' Cancel value is copied back to the grid. Some handlers do extra work first: BeforeEdit checks a
' per-column editable expression, EnterCell builds an image toolbar editor once per image column,
' and ItemChanged updates footers, related fields and row styling before raising GridItemChanged.
Imports Easy.Win.EasyGrid
Imports C1.Win.C1FlexGrid
Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl


#Region "事件"
    Public Event GridItemChanged As GridItemChangedEventHandler
    Public Event GridItemChangeEdit As GridItemChangeEditEventHandler
    Public Event GridItemValidate As GridItemValidateEventHandler
    Public Event GridItemBeforeEdit As GridItemBeforeEditEventHandler
    Public Event GridBeforeRowColChange As GridBeforeRowColChangeEventHandler
    Public Event GridAfterRowColChange As GridAfterRowColChangeEventHandler
    Public Event GridEnterCell As GridEnterCellEventHandler
    Public Event GridLeaveCell As GridLeaveCellEventHandler
    Public Event GridClick As GridClickEventHandler
    Public Event GridDoubleClick As GridDoubleClickEventHandler
#End Region


#Region "初始化"
#End Region

#Region " 共享事件 "

    ''' <summary>
    ''' Blocks editing when a column has a non-empty DB_EditableExpress that evaluates false for
    ''' this row. In that case the edit is cancelled and GridItemBeforeEdit is never raised.
    ''' </summary>
    Friend Sub EasyGrid_BeforeEdit(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs)
        If sender.Cols(e.Col).DB_EditableExpress <> "" Then
            If Not GetBaseItemExpressionValue(Me, CType(sender, EasyGrid), e.Row, sender.Cols(e.Col).DB_EditableExpress) Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        Dim args As New GridItemBeforeEditEventArgs
        args._Grid = CType(sender, EasyGrid)
        ' The grid name is used when set; otherwise the update table name is used. For example, a
        ' grid with Name "" and UpdateTableName "Orders" is reported as "Orders".
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.Row = e.Row
        args.Col = e.Col
        RaiseEvent GridItemBeforeEdit(Me, args)
        ' The subscriber's Cancel value overwrites e.Cancel, so a handler setting Cancel stops the
        ' edit.
        e.Cancel = args.Cancel
        args = Nothing
    End Sub
    Friend Sub EasyGrid_BeforeRowColChange(ByVal sender As Object, ByVal e As EasyGrid.BeforeRowColChangeEventArgs)
        Dim args As New GridBeforeRowColChangeEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.NewRow = e.NewRow
        args.NewCol = e.NewCol
        args.OldRow = e.OldRow
        args.OldCol = e.OldCol
        RaiseEvent GridBeforeRowColChange(Me, args)
        ' The subscriber can veto the cursor move by setting Cancel, which is passed back to the
        ' grid.
        e.Cancel = args.Cancel
        args = Nothing
    End Sub
    Friend Sub EasyGrid_AfterRowColChange(ByVal sender As Object, ByVal e As EasyGrid.AfterRowColChangeEventArgs)
        Dim args As New GridAfterRowColChangeEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.NewRow = e.NewRow
        args.NewCol = e.NewCol
        args.OldRow = e.OldRow
        args.OldCol = e.OldCol
        RaiseEvent GridAfterRowColChange(Me, args)
        args = Nothing
    End Sub
    Friend Sub EasyGrid_ChangeEdit(ByVal sender As Object, ByVal e As EventArgs)
        Dim args As New GridRowColEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        ' This event carries no position, so the row and column come from the grid's current cell.
        args.Row = sender.Row
        args.Col = sender.Col
        RaiseEvent GridItemChangeEdit(Me, args)
        args = Nothing
    End Sub
    Friend Sub EasyGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim args As New GridRowColEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.Row = sender.Row
        args.Col = sender.Col
        RaiseEvent GridDoubleClick(Me, args)
        args = Nothing
    End Sub
    Friend Sub EasyGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim args As New GridRowColEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.Row = sender.Row
        args.Col = sender.Col
        RaiseEvent GridClick(Me, args)
        args = Nothing
    End Sub
    ''' <summary>
    ''' Stores the hovered image toolbar in _ActiveC1ToolBarImage2, so that field holds the toolbar
    ''' last hovered.
    ''' </summary>
    Private Sub C1ToolBarImage2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        _ActiveC1ToolBarImage2 = CType(sender, C1.Win.C1Command.C1ToolBar)
    End Sub
    Friend Sub EasyGrid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim colIndex As Integer = sender.Col
        If sender.Cols(colIndex).FieldType = EasyGrid.Column.FieldTypeEnum.Image Then

            ' The image menu commands show only when both the grid and the current column allow
            ' editing. The clear command mirrors that visibility.
            cmdGetImageMenu2.Visible = sender.AllowEditing AndAlso sender.Cols(sender.Col).AllowEditing
            cmdImageClear2.Visible = cmdGetImageMenu2.Visible

            ' The toolbar editor is built the first time an image column is entered and kept as
            ' the column's Editor. Later visits to that column reuse it.
            If sender.Cols(sender.Col).Editor Is Nothing Then
                Dim guil As New C1.Win.C1Command.C1ToolBar
                AddHandler guil.MouseHover, AddressOf C1ToolBarImage2_MouseHover
                guil.AutoSize = False
                With sender.Cols(sender.Col)
                    ' Maps the column's image alignment to a background layout, for example Scale
                    ' becomes Zoom. Alignments not listed keep the toolbar's default layout.
                    Select Case .TextAlign
                        Case ImageAlignEnum.LeftTop
                            guil.BackgroundImageLayout = ImageLayout.None
                        Case ImageAlignEnum.CenterCenter
                            guil.BackgroundImageLayout = ImageLayout.Center
                        Case ImageAlignEnum.Stretch
                            guil.BackgroundImageLayout = ImageLayout.Stretch
                        Case ImageAlignEnum.Scale
                            guil.BackgroundImageLayout = ImageLayout.Zoom
                    End Select
                End With

                ' The toolbar keeps a reference to its owning grid in Tag.
                guil.Tag = sender

                guil.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {New C1.Win.C1Command.C1CommandLink(cmdGetImageMenu2), New C1.Win.C1Command.C1CommandLink(cmdImageClear2), New C1.Win.C1Command.C1CommandLink(cmdImageMgr2)})
                sender.Controls.Add(guil)
                sender.Cols(sender.Col).Editor = guil
            End If
        End If

        Dim args As New GridRowColEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.Row = sender.Row
        args.Col = sender.Col
        RaiseEvent GridEnterCell(Me, args)
        args = Nothing

    End Sub
    Friend Sub EasyGrid_ItemChanged(ByVal sender As Object, ByVal e As EasyGrid.ItemChangedEventArgs)
        ' In Brow mode a change does nothing here: footers are not recomputed and GridItemChanged
        ' is not raised.
        If m_OperateMode = OperateModeEnum.Brow Then Exit Sub
        Dim tablename As String = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        ExeExpressionForGridFooter(Me, tablename, e.Col)
        ' Related data is filled into the grid only for columns bound to a field name.
        If sender.Cols(e.Col).FieldName <> "" Then SelDataInfoToGridItem(CType(sender, EasyGrid), e.Row, e.Col)

        EasyUser.SetGridDynamicStyle(Grid, e.Row)
        Dim args As New GridItemChangedEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = tablename
        args.Row = e.Row
        args.Col = e.Col
        args.NewValue = e.NewValue
        args.OldValue = e.OldValue
        args.OriginalValue = e.OriginalValue
        RaiseEvent GridItemChanged(Me, args)
        args = Nothing
        ' Sets _RaiseEvent only when the changed cell matches the remembered edit cell, _EditRow
        ' and _EditCol.
        If e.Row = _EditRow And e.Col = _EditCol Then
            _RaiseEvent = True
        End If
    End Sub

    Friend Sub EasyGrid_LeaveCell(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim args As New GridRowColEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.Row = sender.Row
        args.Col = sender.Col
        RaiseEvent GridLeaveCell(Me, args)
        args = Nothing
    End Sub

    Friend Sub EasyGrid_ValidateEdit(ByVal sender As Object, ByVal e As EasyGrid.ValidateEditEventArgs)
        Dim args As New GridItemValidateEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.Row = e.Row
        args.Col = e.Col
        args.NewValue = e.NewValue
        args.OldValue = e.OldValue
        RaiseEvent GridItemValidate(Me, args)
        ' A subscriber can reject the new value by setting Cancel.
        e.Cancel = args.Cancel
        args = Nothing
        ' Focus returns to the grid after validation unless a new row is being added.
        If Not _BeginAddNew Then
            sender.Focus()
        End If
    End Sub
#End Region

End Class
