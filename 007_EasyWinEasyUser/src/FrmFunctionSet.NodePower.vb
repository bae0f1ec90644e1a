' Walks a menu tree and writes each marked node's viewable-user list back to t_Item and to the
' group or module table, adding or removing ID according to the node's check state.
' SaveBasicNodePower recurses through the tree; for each node tagged "1" it rebuilds the list with
' BuildUserList before issuing the updates, and other nodes are only descended into.
Imports System.Data.OleDb
Imports Easy.Win.EasyGrid

Partial Friend Class FrmFunctionSet
    Inherits System.Windows.Forms.Form

   
#Region " 保存模块到数据库 "
    ''' <summary>
    ''' 保存子菜单到数据库
    ''' </summary>
    ''' <param name="node">上一层菜单节点</param>
    Private Sub SaveBasicNodePower(ByVal GroupTableName As String, ByVal BasicTableName As String, ByVal node As TreeNode)
        Dim LStrList, str As String
        Dim nodeInt As TreeNode
        Dim Color As Color

        For Each nodeInt In node.Nodes
            ' Only nodes tagged "1" carry a stored list, which is the second '|'-separated piece
            ' of the node's Name.
            If nodeInt.Tag = "1" Then
                LStrList = EasyFC.GetSubString(nodeInt.Name, "|", 2)
                If Type = 1 Then    '分组
                    LStrList = Me.BuildUserList(LStrList, ID, Type, nodeInt.Checked)
                Else    '用户
                    Color = nodeInt.ForeColor
                    ' SteelBlue user nodes keep their list as read, though it is still written
                    ' back below.
                    If Color.Equals(System.Drawing.Color.SteelBlue) Then
                        'do nothing
                    Else
                        LStrList = Me.BuildUserList(LStrList, ID, Type, nodeInt.Checked)
                    End If
                End If

                ' Quotes are doubled so the list can sit inside the SQL string literal;
                ' Val(nodeInt.Name) takes the leading number of the Name as FID.
                LStrList = Replace(LStrList, "'", "''")
                m_Cnn.Execute("Update t_Item Set FViewableUsers='" & LStrList & "' Where FID=" & Val(nodeInt.Name))
                If nodeInt.ImageIndex = 1 Then  '功能分组
                    str = "Update " & GroupTableName & " Set FViewableUsers='" & LStrList & "' Where FID=" & Val(nodeInt.Name)
                    m_Cnn.Execute(str)
                    ' Group nodes recurse so their children are saved too, while module nodes are
                    ' leaves.
                    Me.SaveBasicNodePower(GroupTableName, BasicTableName, nodeInt)
                ElseIf nodeInt.ImageIndex = 2 Then  '功能模块
                    str = "Update " & BasicTableName & " Set FViewableUsers='" & LStrList & "' Where FID=" & Val(nodeInt.Name)
                    m_Cnn.Execute(str)
                End If
            Else    '菜单分组
                Me.SaveBasicNodePower(GroupTableName, BasicTableName, nodeInt)
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' The list with ID put in (Checked) or taken out of its part: users (Type 1) before the ';', groups after it.
    ''' </summary>
    Private Function BuildUserList(ByVal List As String, ByVal ID As Integer, ByVal Type As Integer, ByVal Checked As Boolean) As String
        Dim Part(1) As String
        Part(0) = EasyFC.GetSubString(List & "", ";", 1)
        Part(1) = EasyFC.GetSubString(List & "", ";", 2)
        Dim IDs As New List(Of String)
        ' Blank entries and any entry whose value equals ID are dropped, so ID is never listed
        ' twice.
        For Each s As String In Split(Part(IIf(Type = 1, 0, 1)), ",")
            If Trim(s) <> "" AndAlso Val(s) <> ID Then IDs.Add(Trim(s))
        Next
        ' Example: with List "3,5;7", ID 5 and Type 1, unchecked gives "3;7" and checked gives
        ' "3,5;7", with 5 moved to the end.
        If Checked Then IDs.Add(CStr(ID))
        Part(IIf(Type = 1, 0, 1)) = Join(IDs.ToArray(), ",")
        Return Part(0) & ";" & Part(1)
    End Function

End Class
