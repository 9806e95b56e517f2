' Stand-in for the maker's shared library (not part of this program): SydaRa.Conversion.
Namespace SydaRa

    ''' <summary>
    ''' Tolerant conversions: Nothing and DBNull give "", 0 or False.
    ''' </summary>
    Public Module Conversion

        Public Function ToText(ByVal Value As Object) As String
            If Value Is Nothing OrElse TypeOf Value Is System.DBNull Then Return ""
            Return Value.ToString()
        End Function

        Public Function ToInteger(ByVal Value As Object) As Integer
            If Value Is Nothing OrElse TypeOf Value Is System.DBNull Then Return 0
            Return System.Convert.ToInt32(Value)
        End Function

        Public Function ToBoolean(ByVal Value As Object) As Boolean
            If Value Is Nothing OrElse TypeOf Value Is System.DBNull Then Return False
            Return System.Convert.ToBoolean(Value)
        End Function

    End Module

End Namespace
