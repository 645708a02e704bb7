''' <summary>
''' The driver's own name for the data type codes (the same members and values as AlreViaType),
''' used where the driver reads or creates arrays.
''' </summary>
Partial Public Class DataTypes

    Public Enum ADwinType
        Int8 = 1
        Int16 = 2
        Int32 = 3
        [Long] = 4
        [Single] = 5
        [Double] = 6
        Int64 = 7
        [String] = 8
    End Enum

    Public Shared Function TypeCodeToADwinType(ByVal typeCode As TypeCode) As ADwinType
        Return CType(TypeCodeToAlreViaType(typeCode), ADwinType)
    End Function

    Public Shared Function ADwinTypeToTypeCode(ByVal adwinType As ADwinType) As TypeCode
        Return AlreViaTypeToTypeCode(CType(adwinType, AlreViaType))
    End Function
End Class
