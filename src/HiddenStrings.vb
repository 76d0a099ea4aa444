' The members in this file stand for the controls' hidden strings, which are not decoded here:
' each is declared only so that the files build, and returns its structure empty.

Partial Public Class TextEditColumn
    Partial Private Class EditBoxClass
        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function sc(ByVal Key As String) As an
            Return New an()
        End Function

        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function va(ByVal Key As String) As am
            Return New am()
        End Function

        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function rx(ByVal Key As String) As an
            Return New an()
        End Function

        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function rx(ByVal PageName As String, ByVal PageWidth As Integer, ByVal PageHeight As Integer, ByVal PageScroll As Boolean) As an
            Return New an()
        End Function
    End Class
End Class

Partial Public Class DatePickerColumn
    Partial Private Class DatePickerObject
        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function gt(ByVal Key As String) As StringItem
            Return New StringItem()
        End Function

        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function uv(ByVal Key As String) As IntegerItem
            Return New IntegerItem()
        End Function

        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function go(ByVal Key As String) As StringItem
            Return New StringItem()
        End Function

        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function go(ByVal PageName As String, ByVal PageWidth As Integer, ByVal PageHeight As Integer, ByVal PageScroll As Boolean) As StringItem
            Return New StringItem()
        End Function
    End Class
End Class

Partial Public Class NumericColumn
    Partial Private Class NumericBox
        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function oa(ByVal Key As String) As TextItem
            Return New TextItem()
        End Function

        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function uy(ByVal Key As String) As IntegerItem
            Return New IntegerItem()
        End Function
    End Class
End Class

Partial Public Class DateTimeColumn
    Partial Private Class DateBox
        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function CalMonth(ByVal Key As String) As CalText
            Return New CalText()
        End Function

        ' Stands for one of the control's hidden strings, which are not decoded here.
        Private Function CalDay(ByVal Key As String) As cal
            Return New cal()
        End Function
    End Class
End Class

Partial Public Class DataGridCommands
    ' Stands for one of the control's hidden strings, which are not decoded here.
    Private Function DatePickerInit(ByVal Key As String, Optional ByVal UpperCase As Boolean = True) As MyString2
        Return New MyString2()
    End Function
End Class
