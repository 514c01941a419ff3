''' <summary>
''' Reformats a WMI datetime string by fixed character positions into a month/day/year date or an
''' hour:minute:second time.
''' </summary>
Module Conversion
    Public Function ConvWMIDate(ByVal WMIDateTime)
        Dim strYear, strMonth, strDay As String

        strYear = Mid(WMIDateTime, 1, 4)
        strMonth = Mid(WMIDateTime, 5, 2)
        strDay = Mid(WMIDateTime, 7, 2)

        Return strMonth & "/" & strDay & "/" & strYear
    End Function

    Public Function ConvWMITime(ByVal WMIDateTime)
        Dim strHour, strMinute, strSecond As String

        ' Time fields follow the eight date characters, at 1-based positions 9-14.
        strHour = Mid(WMIDateTime, 9, 2)
        strMinute = Mid(WMIDateTime, 11, 2)
        strSecond = Mid(WMIDateTime, 13, 2)

        Return strHour & ":" & strMinute & ":" & strSecond
    End Function
End Module
