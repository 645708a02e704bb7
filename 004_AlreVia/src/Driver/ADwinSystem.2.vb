Namespace Driver

    Partial Public Class ADwinSystem

        ''' <summary>
        ''' Gets the values of all global integer parameters Par_1 to Par_80.
        ''' </summary>
        ''' <param name="firstArrayIndex">With One, Par_n is at index n of the returned array.</param>
        Public Function GetPars(ByVal firstArrayIndex As FirstArrayIndex) As Int32()
            Return Me.Pars.GetAsArray(firstArrayIndex)
        End Function

    End Class

End Namespace
