''' <summary>
''' Text box of the import screen's path fields. The screen sets only the normal case, the text
''' type and two decimals, so it behaves as a plain TextBox.
''' </summary>
Public Class TxtBox
    Inherits TextBox

    Public Enum rCase
        Normal
    End Enum

    Public Enum rType
        Text
    End Enum

    Public Property TxtCase As rCase = rCase.Normal
    Public Property TxtDeci As Integer
    Public Property TxtType As rType = rType.Text

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New()
        container.Add(Me)
    End Sub
End Class
