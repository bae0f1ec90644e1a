' Replaces each bracketed name in a filter string with that parameter's value taken from the given
' form, after SetSysPara has first run over the string with CnnMain. Values whose data type has a
' mark are passed through SQLEncode and wrapped in that mark, and the text is scanned left to
' right until no opening bracket remains.
Imports Microsoft.VisualBasic
Imports Easy.Win.EasyBase
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Easy.Win.MiriBex

Partial Module ModMain
    Public Function SetDynFilter(ByVal Form As Object, ByVal DynFilter As String) As String
        DynFilter = SetSysPara(CnnMain, DynFilter)

        Dim tmpP As Integer
        Dim tmpPP As Integer
        Dim key As String
        Dim Value As String
        Try
            tmpP = InStr(DynFilter, "[")
            Dim valuemark As String
            While tmpP > 0
                tmpPP = InStr(tmpP + 1, DynFilter, "]")
                key = Mid(DynFilter, tmpP + 1, tmpPP - tmpP - 1)
                Value = ""
                If key <> "" Then
                    Value = GetParameterValue(Form, key)
                    ' When GetMark returns a non-empty mark for the parameter's type, the value is
                    ' encoded first and then wrapped in that mark on both sides.
                    valuemark = EasyFC.GetMark(GetParameterDataType(Form, key))
                    If valuemark <> "" Then
                        Value = EasyFC.SQLEncode(Value)
                    End If
                    DynFilter = Left$(DynFilter, tmpP - 1) & valuemark & _
                                Value & valuemark & _
                                Mid(DynFilter, tmpPP + 1)
                End If
                ' The next search starts just past the inserted text, so brackets inside a
                ' substituted value are not scanned again. For example, "A=[X]" with value 5 and
                ' mark "'" becomes "A='5'", and the search resumes at 3+2+1=6. An empty "[]" is
                ' left in place and skipped.
                If key <> "" Then tmpP = InStr(tmpP + Len(valuemark) * 2 + Len(Value), DynFilter, "[") Else tmpP = InStr(tmpPP + 1, DynFilter, "[")
            End While
        Catch ex As Exception
            ' An unmatched "[" makes tmpPP zero and Mid fails; the message is shown and the string
            ' is returned as far as it was substituted.
            MsgBox("动态过滤条件定义错误，信息：" & ex.Message)
        End Try
        Return DynFilter
    End Function
End Module
