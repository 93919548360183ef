Namespace VideoConverter
''' <summary>
''' Conversion state of a list item. The values are sent as wParam of MSG_CONVERTER_CHANGE
''' (ConverterManager sends 5 on a failed start and 2 on a started one).
''' </summary>
Public Enum ConvertStates
    [DEFAULT] = 0
    ALLOWCONVERT = 1
    CONVERTING = 2
    FORBIDDEN = 3
    SUCCESS = 4
    FAILED = 5
End Enum
End Namespace
