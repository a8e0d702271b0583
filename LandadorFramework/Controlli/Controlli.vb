Namespace Controlli

    ' The forms' controls that add nothing to the standard ones.

    Public Class ButtonEx2
        Inherits Button
    End Class

    Public Class ComboBoxEx2
        Inherits ComboBox

        ''' <summary>
        ''' Mono's ListControl finds the item by Equals on the bound value, where .NET's data view
        ''' first converts it to the column's type: the forms set enums (and an Integer on an SByte
        ''' column), so the value is converted to the column's type here.
        ''' </summary>
        Public Shadows Property SelectedValue As Object
            Get
                Return MyBase.SelectedValue
            End Get
            Set(ByVal value As Object)
                Dim pd = If(DataManager Is Nothing OrElse String.IsNullOrEmpty(ValueMember), Nothing, DataManager.GetItemProperties().Find(ValueMember, True))
                If pd IsNot Nothing AndAlso pd.PropertyType.IsPrimitive AndAlso TypeOf value Is IConvertible AndAlso value.GetType() IsNot pd.PropertyType Then
                    value = Convert.ChangeType(value, pd.PropertyType)
                End If
                MyBase.SelectedValue = value
            End Set
        End Property
    End Class

    Public Class GroupBoxEx
        Inherits GroupBox
    End Class

    Public Class LabelEx
        Inherits Label
    End Class

    Public Class TreeViewEx
        Inherits TreeView
    End Class

    Public Class ListViewEx
        Inherits ListView

        ''' <summary>
        ''' The header colour of the lists, the light blue of the Office 2007 look.
        ''' </summary>
        Public Shared ReadOnly Property DefaultHeaderBackColor As Color
            Get
                Return Color.FromArgb(217, 229, 245)
            End Get
        End Property
    End Class

End Namespace
