''' <summary>
''' The icon of a MyMessage box. The screens name the same few icons under several names (cdi*, smi*
''' and plain), so each name maps onto one of the message box icons in MyMessage.
''' </summary>
Public Enum CustomDialogIcons
    Ok
    Information
    Exclamation
    DialogExclamation
    [Error]
    CriticalError
    cdiInformation
    cdiExclamation
    smiError
    smiExclamation
End Enum
