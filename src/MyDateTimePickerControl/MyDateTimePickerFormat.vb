' Two display formats, Long and Short, for a date-time picker.
Namespace MyDateTimePickerControl
Public Enum MyDateTimePickerFormat
    [Long]
    [Short]
End Enum
End Namespace
