Option Strict Off
Option Explicit On
''' <summary>
''' Number conversions that do not depend on the culture's decimal separator.
''' </summary>
Module CIntlSafeConversion

    ''' <summary>
    ''' Reads text written with "." as the decimal point, else with the current culture's separator.
    ''' Text that is not a number gives 0, as Val does.
    ''' </summary>
    Public Function CIntlSafeSng(ByVal sValue As String) As Single
        Dim sngValue As Single
        If Single.TryParse(sValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, sngValue) Then
            Return sngValue
        End If
        If Single.TryParse(sValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, sngValue) Then
            Return sngValue
        End If
        Return 0
    End Function

End Module
