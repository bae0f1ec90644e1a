' Sets the enabled state of a designer window's edit, alignment, z-order and grid-column commands
' to match how many objects are selected and whether the lock command is checked. A single routine
' handles three designer form types, and each branch writes the same pattern to that form's own
' controls. The enabled state is worked out only when this routine runs. After the selection or
' the cmdLock check state changes, it has to be called again, or the commands keep their old
' state.
Option Strict Off
Option Explicit On

Module ModDesign

    ''' <summary>
    ''' DesignerForm is typed as Object so that one routine can serve several unrelated form
    ''' classes. Each branch casts it to the concrete form and sets that form's command controls.
    ''' SelectedCount picks one of three profiles: zero, exactly one, or anything else. Because Case
    ''' Else catches every remaining value, a negative count gets the same profile as a
    ''' multi-selection.
    ''' </summary>
    Public Sub SetMenuForSel(ByVal DesignerForm As Object, ByVal SelectedCount As Short)
        ' Both flags are locals that start out False. Grid commands therefore stay disabled unless
        ' the selected object is found to be a grid. The bill branch uses only m_IsGridSel, and
        ' the print branch uses only m_IsGridColSel.
        Dim m_IsGridSel As Boolean, m_IsGridColSel As Boolean
        ' Select Case True runs the first branch whose TypeOf test passes. If the form is none of
        ' the three listed types, nothing is changed at all.
        Select Case True
            Case TypeOf DesignerForm Is frmBillDesigner

                With CType(DesignerForm, frmBillDesigner)

                    ' The three count cases together assign every edit, alignment and z-order
                    ' command. Whatever state was left over from an earlier selection is always
                    ' overwritten.
                    Select Case SelectedCount
                        ' With nothing selected, every command that acts on a selection is
                        ' disabled, whatever the lock state.
                        Case 0
                            .cmdDelObj.Enabled = False
                            .cmdCopy.Enabled = False
                            .cmdCut.Enabled = False
                            .cmdAlignBottom.Enabled = False
                            .cmdAlignCH.Enabled = False
                            .cmdAlignCV.Enabled = False
                            .cmdAlignHC.Enabled = False
                            .cmdAlignHeight.Enabled = False
                            .cmdAlignLeft.Enabled = False
                            .cmdAlignRight.Enabled = False
                            .cmdAlignSameAll.Enabled = False
                            .cmdAlignSH.Enabled = False
                            .cmdAlignSV.Enabled = False
                            .cmdAlignSH2.Enabled = False
                            .cmdAlignSV2.Enabled = False
                            .cmdAlignTop.Enabled = False
                            .cmdAlignVC.Enabled = False
                            .cmdAlignWidth.Enabled = False
                            .cmdBringToFront.Enabled = False
                            .cmdSendToBack.Enabled = False
                        ' With one object selected, delete, copy, cut and z-order are available.
                        ' Of the alignment commands, only cmdAlignCH and cmdAlignCV can be
                        ' enabled; all the others stay off until at least two objects are
                        ' selected.
                        Case 1
                            .cmdDelObj.Enabled = True
                            .cmdCopy.Enabled = True
                            .cmdCut.Enabled = True

                            .cmdAlignBottom.Enabled = False
                            ' "True And (Not .cmdLock.Checked)" works out to just Not
                            ' cmdLock.Checked. A checked lock therefore disables this command even
                            ' though an object is selected.
                            .cmdAlignCH.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignCV.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignHC.Enabled = False
                            .cmdAlignHeight.Enabled = False
                            .cmdAlignLeft.Enabled = False
                            .cmdAlignRight.Enabled = False
                            .cmdAlignSameAll.Enabled = False
                            .cmdAlignSH.Enabled = False
                            .cmdAlignSV.Enabled = False
                            .cmdAlignSH2.Enabled = False
                            .cmdAlignSV2.Enabled = False
                            .cmdAlignTop.Enabled = False
                            .cmdAlignVC.Enabled = False
                            .cmdAlignWidth.Enabled = False
                            .cmdBringToFront.Enabled = True
                            .cmdSendToBack.Enabled = True
                        ' Two or more selected objects make every alignment command possible, but
                        ' each one is still held off by cmdLock.
                        Case Else
                            .cmdDelObj.Enabled = True
                            .cmdCopy.Enabled = True
                            .cmdCut.Enabled = True

                            ' Worked example: with 3 objects selected and cmdLock checked, delete,
                            ' copy, cut, bring-to-front and send-to-back are enabled, and all
                            ' fifteen alignment commands are disabled. If cmdLock is unchecked,
                            ' all of them are enabled.
                            .cmdAlignBottom.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignCH.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignCV.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignHC.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignHeight.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignLeft.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignRight.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSameAll.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSH.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSV.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSH2.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSV2.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignTop.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignVC.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignWidth.Enabled = True And (Not .cmdLock.Checked)
                            ' The z-order commands, like delete, copy and cut, are not gated by
                            ' cmdLock. They follow only the selection count.
                            .cmdBringToFront.Enabled = True
                            .cmdSendToBack.Enabled = True
                    End Select

                    ' GetSelObj is consulted only when something is selected. With an empty
                    ' selection the grid flag stays False and the call is never made.
                    If SelectedCount > 0 Then
                        ' The check compares the runtime class's short name as a string. A
                        ' subclass with a different name will not match. Any class named EasyGrid
                        ' matches, whatever its namespace. When several objects are selected, only
                        ' the object GetSelObj returns decides the outcome.
                        If GetSelObj(.Page, True).GetType.Name = "EasyGrid" Then
                            m_IsGridSel = True
                        End If
                    End If

                    ' The seven grid-column commands of the bill designer are all enabled or
                    ' disabled together from the single grid flag.
                    .cmdDelGridColSel.Enabled = m_IsGridSel
                    .cmdDelGridColHide.Enabled = m_IsGridSel
                    .cmdHideGridSelCol.Enabled = m_IsGridSel
                    .cmdShowAllGridCol.Enabled = m_IsGridSel
                    .cmdAddGridCol.Enabled = m_IsGridSel
                    .cmdGridInsertColAfter.Enabled = m_IsGridSel
                    .cmdGridInsertColBefore.Enabled = m_IsGridSel
                End With

            ' The print designer branch repeats the bill designer's count profiles exactly,
            ' against frmPrintDesigner's own controls.
            Case TypeOf DesignerForm Is frmPrintDesigner

                With CType(DesignerForm, frmPrintDesigner)

                    Select Case SelectedCount
                        Case 0
                            .cmdDelObj.Enabled = False
                            .cmdCopy.Enabled = False
                            .cmdCut.Enabled = False
                            .cmdAlignBottom.Enabled = False
                            .cmdAlignCH.Enabled = False
                            .cmdAlignCV.Enabled = False
                            .cmdAlignHC.Enabled = False
                            .cmdAlignHeight.Enabled = False
                            .cmdAlignLeft.Enabled = False
                            .cmdAlignRight.Enabled = False
                            .cmdAlignSameAll.Enabled = False
                            .cmdAlignSH.Enabled = False
                            .cmdAlignSV.Enabled = False
                            .cmdAlignSH2.Enabled = False
                            .cmdAlignSV2.Enabled = False
                            .cmdAlignTop.Enabled = False
                            .cmdAlignVC.Enabled = False
                            .cmdAlignWidth.Enabled = False
                            .cmdBringToFront.Enabled = False
                            .cmdSendToBack.Enabled = False
                        Case 1
                            .cmdDelObj.Enabled = True
                            .cmdCopy.Enabled = True
                            .cmdCut.Enabled = True

                            .cmdAlignBottom.Enabled = False
                            .cmdAlignCH.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignCV.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignHC.Enabled = False
                            .cmdAlignHeight.Enabled = False
                            .cmdAlignLeft.Enabled = False
                            .cmdAlignRight.Enabled = False
                            .cmdAlignSameAll.Enabled = False
                            .cmdAlignSH.Enabled = False
                            .cmdAlignSV.Enabled = False
                            .cmdAlignSH2.Enabled = False
                            .cmdAlignSV2.Enabled = False
                            .cmdAlignTop.Enabled = False
                            .cmdAlignVC.Enabled = False
                            .cmdAlignWidth.Enabled = False
                            .cmdBringToFront.Enabled = True
                            .cmdSendToBack.Enabled = True
                        Case Else
                            .cmdDelObj.Enabled = True
                            .cmdCopy.Enabled = True
                            .cmdCut.Enabled = True

                            .cmdAlignBottom.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignCH.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignCV.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignHC.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignHeight.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignLeft.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignRight.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSameAll.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSH.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSV.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSH2.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSV2.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignTop.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignVC.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignWidth.Enabled = True And (Not .cmdLock.Checked)
                            .cmdBringToFront.Enabled = True
                            .cmdSendToBack.Enabled = True
                    End Select

                    ' The grid test works the same way as in the bill branch: it is skipped on an
                    ' empty selection and matched by the type name EasyGrid.
                    If SelectedCount > 0 Then
                        If GetSelObj(.Page, True).GetType.Name = "EasyGrid" Then
                            m_IsGridColSel = True
                        End If
                    End If


                    ' Only four grid-column commands are updated here: delete, add, insert after
                    ' and insert before. This form has no hide or show-all column commands set by
                    ' this routine.
                    .cmdDelGridColSel.Enabled = m_IsGridColSel

                    .cmdAddGridCol.Enabled = m_IsGridColSel
                    .cmdGridInsertColAfter.Enabled = m_IsGridColSel
                    .cmdGridInsertColBefore.Enabled = m_IsGridColSel
                End With

            ' The layer designer gets the same count and lock profiles as the other two forms.
            Case TypeOf DesignerForm Is frmNvgLayerDesigner

                With CType(DesignerForm, frmNvgLayerDesigner)

                    ' No grid check follows this Select Case. This branch never changes any
                    ' grid-column command, and m_IsGridSel and m_IsGridColSel go unused for this
                    ' form.
                    Select Case SelectedCount
                        Case 0
                            .cmdDelObj.Enabled = False
                            .cmdCopy.Enabled = False
                            .cmdCut.Enabled = False
                            .cmdAlignBottom.Enabled = False
                            .cmdAlignCH.Enabled = False
                            .cmdAlignCV.Enabled = False
                            .cmdAlignHC.Enabled = False
                            .cmdAlignHeight.Enabled = False
                            .cmdAlignLeft.Enabled = False
                            .cmdAlignRight.Enabled = False
                            .cmdAlignSameAll.Enabled = False
                            .cmdAlignSH.Enabled = False
                            .cmdAlignSV.Enabled = False
                            .cmdAlignSH2.Enabled = False
                            .cmdAlignSV2.Enabled = False
                            .cmdAlignTop.Enabled = False
                            .cmdAlignVC.Enabled = False
                            .cmdAlignWidth.Enabled = False
                            .cmdBringToFront.Enabled = False
                            .cmdSendToBack.Enabled = False
                        Case 1
                            .cmdDelObj.Enabled = True
                            .cmdCopy.Enabled = True
                            .cmdCut.Enabled = True

                            .cmdAlignBottom.Enabled = False
                            .cmdAlignCH.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignCV.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignHC.Enabled = False
                            .cmdAlignHeight.Enabled = False
                            .cmdAlignLeft.Enabled = False
                            .cmdAlignRight.Enabled = False
                            .cmdAlignSameAll.Enabled = False
                            .cmdAlignSH.Enabled = False
                            .cmdAlignSV.Enabled = False
                            .cmdAlignSH2.Enabled = False
                            .cmdAlignSV2.Enabled = False
                            .cmdAlignTop.Enabled = False
                            .cmdAlignVC.Enabled = False
                            .cmdAlignWidth.Enabled = False
                            .cmdBringToFront.Enabled = True
                            .cmdSendToBack.Enabled = True
                        Case Else
                            .cmdDelObj.Enabled = True
                            .cmdCopy.Enabled = True
                            .cmdCut.Enabled = True

                            .cmdAlignBottom.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignCH.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignCV.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignHC.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignHeight.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignLeft.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignRight.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSameAll.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSH.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSV.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSH2.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignSV2.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignTop.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignVC.Enabled = True And (Not .cmdLock.Checked)
                            .cmdAlignWidth.Enabled = True And (Not .cmdLock.Checked)
                            ' As in the other branches, z-order stays enabled for any non-zero
                            ' selection regardless of cmdLock. This is the last assignment the
                            ' routine makes for this form type.
                            .cmdBringToFront.Enabled = True
                            .cmdSendToBack.Enabled = True
                    End Select
                End With
        End Select
    End Sub


End Module
