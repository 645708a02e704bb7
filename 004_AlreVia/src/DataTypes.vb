''' <summary>
''' Converts between AlreViaType codes and .NET TypeCode values in both directions using two shared
''' Select Case lookups. The mappings are not symmetric: Long maps to TypeCode.Int32, but
''' TypeCode.Int32 maps back to Int32, so TypeCodeToAlreViaType never returns Long. Any value
''' without a matching case raises NotSupportedException.
''' </summary>
Public Class DataTypes

    ''' <summary>
    ''' Members are numbered 1 through 8 and 0 is not a member, so a default-initialised variable of
    ''' this type falls into the Case Else branches below.
    ''' </summary>
    Public Enum AlreViaType
        Int8 = 1
        Int16 = 2
        Int32 = 3
        [Long] = 4
        [Single] = 5
        [Double] = 6
        Int64 = 7
        [String] = 8
    End Enum

    Public Shared Function TypeCodeToAlreViaType(ByVal typeCode As TypeCode) As AlreViaType
        Select Case typeCode
            Case TypeCode.Byte
                Return AlreViaType.Int8
            Case TypeCode.Int16
                Return AlreViaType.Int16
            Case TypeCode.Int32
                Return AlreViaType.Int32
            Case TypeCode.Single
                Return AlreViaType.Single
            Case TypeCode.Double
                Return AlreViaType.Double
            Case TypeCode.Int64
                Return AlreViaType.Int64
            Case TypeCode.String
                Return AlreViaType.String
            Case Else
                ' Reached for type codes with no case, such as TypeCode.SByte, UInt16, Boolean or
                ' Decimal; the message names the rejected code.
                Throw New NotSupportedException("The TypeCode " & typeCode.ToString() & " is not supported.")
        End Select
    End Function

    Public Shared Function AlreViaTypeToTypeCode(ByVal alreviaType As AlreViaType) As TypeCode
        Select Case alreviaType
            Case AlreViaType.Int8
                Return TypeCode.Byte
            Case AlreViaType.Int16
                Return TypeCode.Int16
            Case AlreViaType.Int32
                Return TypeCode.Int32
            Case AlreViaType.Long
                Return TypeCode.Int32
            Case AlreViaType.Single
                Return TypeCode.Single
            Case AlreViaType.Double
                Return TypeCode.Double
            Case AlreViaType.Int64
                Return TypeCode.Int64
            Case AlreViaType.String
                Return TypeCode.String
            Case Else
                Throw New NotSupportedException("The AlreViaType " & alreviaType.ToString() & " is not supported.")
        End Select
    End Function
End Class
