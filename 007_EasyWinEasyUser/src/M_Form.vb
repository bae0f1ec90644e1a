''' <summary>
''' M_Form 单据模板(t_m_form)的类别 FClass：FMode_Class(0) 为单据，它的数据表登记在 t_m_DBTable 中。
''' </summary>
Module M_Form
    Public Enum FModeEnum
        FMode_Class = 0
    End Enum
End Module
