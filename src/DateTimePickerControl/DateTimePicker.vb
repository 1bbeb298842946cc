Namespace DateTimePickerControl

    ''' <summary>
    ''' The date picker of the record screen, on the framework's own: its Format takes the long or
    ''' short display of DateTimePickerFormat.
    ''' </summary>
    Public Class DateTimePicker
        Inherits System.Windows.Forms.DateTimePicker

        Public Shadows WriteOnly Property Format() As DateTimePickerFormat
            Set(ByVal Value As DateTimePickerFormat)
                If Value = DateTimePickerFormat.Long Then
                    MyBase.Format = System.Windows.Forms.DateTimePickerFormat.Long
                Else
                    MyBase.Format = System.Windows.Forms.DateTimePickerFormat.Short
                End If
            End Set
        End Property
    End Class

End Namespace
