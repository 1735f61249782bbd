''' <summary>
''' Stand-in for the USB HID link, which needs Windows DLLs that are not to be had here: it reports
''' no USB device, so every report fails and the serial port is the only link.
''' </summary>
Module USB_HID
    Function WriteReport(ByVal Data() As Byte) As Boolean
        Return False
    End Function

    Function ReadReport(ByVal Data() As Byte) As Boolean
        Return False
    End Function
End Module
