Namespace MyDateTimePickerControl
''' <summary>
''' The device's date picker, served by the framework's DateTimePicker: Value and Visible come from
''' it, and Format takes the device picker's MyDateTimePickerFormat.
''' </summary>
Public Class MyDateTimePicker
    Inherits System.Windows.Forms.DateTimePicker

    Public Shadows Property Format() As MyDateTimePickerFormat
        Get
            If MyBase.Format = DateTimePickerFormat.Short Then Return MyDateTimePickerFormat.Short
            Return MyDateTimePickerFormat.Long
        End Get
        Set(ByVal value As MyDateTimePickerFormat)
            If value = MyDateTimePickerFormat.Short Then MyBase.Format = DateTimePickerFormat.Short Else MyBase.Format = DateTimePickerFormat.Long
        End Set
    End Property
End Class
End Namespace
