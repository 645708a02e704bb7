Option Explicit On 

Public Module gin_dll
    ' ===========================================   
    ' Delaration of the dll functions   
    ' =========================================== 

    Public Const DBCcacheLen = 227

    ' defines for providing the minimum of consistency checking   
    Enum DBCsignaltypes
        DST_Signed
        DST_Unsigned
        DST_Float
        DST_Double

    End Enum
    ''' <summary>
    ''' Bound 3 gives indices 0 to 3, one per DBCsignaltypes value.
    ''' </summary>
    Public strDBCsignaltypes(3) As String

    Enum DBCattribKinds
        DAK_unit
        DAK_Message
        DAK_Signal
        DAK_file
    End Enum


    Enum DBCattribTypes
        DAT_String
        DAT_Int
    End Enum

    ''' <summary>
    ''' Declare passes strings as ANSI by default.
    ''' </summary>
    Public Declare Function GINDBC_ReadDBCfile Lib "GINDBC.dll" (ByVal filename As String, ByRef ResuldDBC As Quellfelder.Quellfile, ByVal WithCommens As Boolean, ByVal WithAttributes As Boolean, ByRef Fromatverstion As Integer) As Integer

    ' mask for message id and message extid
    Public Const Vector_ID_Mask = &H7FFFFFFF
    ''' <summary>
    ''' &amp;H80000000 is the Integer sign bit and so negative. ANDing with Vector_ID_Mask keeps the
    ''' lower 31 bits.
    ''' </summary>
    Public Const Vector_EXT_Mask = &H80000000
End Module
