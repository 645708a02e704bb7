Imports System.ComponentModel
Imports AlreVia.Driver

''' <summary>
''' The rules the driver checks before it calls the device: which process a file belongs to, the
''' parameter, data and process numbers, array ranges, and that every refusal comes as one
''' exception type. Making an ADwinSystem loads the native driver (the device stand-in).
''' </summary>
Public Class ProcessFileNameTests

    <Fact>
    Public Sub ProcessNumberComesFromTheLastCharacterOfTheExtension()
        ' The process number comes from the extension's last character. Letters beyond 9 also map
        ' to a number; here D gives 14.
        Assert.Equal(14, Tools.ProcessFilenameToProcessNumber("Test.TC1D"))
    End Sub

    <Theory>
    <InlineData("Test.T9")>
    <InlineData("Test.T9F")>
    Public Sub NamesWithoutAProcessExtensionAreRefused(fileName As String)
        ' Both names are refused with an ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() Tools.ProcessFilenameToProcessNumber(fileName))
    End Sub

End Class

''' <summary>
''' No device number is given here, and every check throws before any device call.
''' </summary>
Public Class DeviceRuleTests

    <Fact>
    Public Sub NumbersOutsideTheirRangeAreRefusedBeforeTheDeviceIsAsked()
        ' Valid ranges shown are Par 1 to 80, FPar up to 80, Data 1 to 255, FIFO up to 255 and
        ' process up to 15. Index 0 is refused for Pars and Datas.
        Using sys As New ADwinSystem()
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() sys.Pars(0))
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() sys.Pars(81))
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() sys.FPars(81))
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() sys.Datas(0))
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() sys.Datas(256))
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() sys.Fifos(256))
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() sys.Processes(16))
            ' The highest numbers are valid.
            Assert.Equal(255, sys.Datas(255).DataNumber)
            Assert.NotNull(sys.Pars(80))
            Assert.NotNull(sys.Processes(15))
        End Using
    End Sub

    <Fact>
    Public Sub ParameterBlocksMustEndAtPar80AndFitTheArray()
        Using sys As New ADwinSystem()
            ' 75 plus 10 values would end at Par 84. A count of 0, an array of 4 for 5 values and
            ' a start index of -1 are refused as well. FirstArrayIndex allows only Zero and One,
            ' so 2 is an invalid enum.
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() sys.Pars.GetAsArray(75, 10))
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() sys.Pars.GetAsArray(1, 0))
            Assert.Throws(Of ArgumentException)(Sub() sys.Pars.GetAsArray(1, 5, New Integer(3) {}, 0))
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() sys.Pars.GetAsArray(1, 2, New Integer(9) {}, -1))
            Assert.Throws(Of InvalidEnumArgumentException)(Function() sys.GetPars(CType(2, FirstArrayIndex)))
        End Using
    End Sub

    <Fact>
    Public Sub DataTransfersMustFitTheArrayOnThePc()
        Using sys As New ADwinSystem()
            ' From index 0 an array of 4 cannot take 5 values, and from index 1 only 3 places are
            ' left. Value 3 is no FirstArrayIndex, and Peek refuses a negative array index.
            Assert.Throws(Of ArgumentException)(Sub() sys.Datas(1).GetAsInt32(1, 5, New Integer(3) {}, 0))
            Assert.Throws(Of ArgumentException)(Sub() sys.Fifos(2).SetAsInt32(5, New Integer(3) {}, 1))
            Assert.Throws(Of InvalidEnumArgumentException)(Function() sys.Datas(1).GetAsDouble(1, 5, CType(3, FirstArrayIndex)))
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() sys.Peek(0, 1, New Integer(0) {}, -1))
        End Using
    End Sub

    <Fact>
    Public Sub ProcessRefusalsAreADwinSystemExceptions()
        ' The empty Test.T91 names process 1 by its extension, so loading it as process 2 is
        ' refused. The exception's Data carries the target number. Process 3 holds nothing, so
        ' setting its Delay is refused by the device. A missing file surfaces as
        ' FileNotFoundException and not as ADwinSystemException.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alrevia-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim file As String = Path.Combine(dir, "Test.T91")
            System.IO.File.WriteAllText(file, "")
            Using sys As New ADwinSystem()
                ' A file for process 1 does not load as process 2.
                Dim ex = Assert.Throws(Of ADwinSystemException)(Sub() sys.Processes(2).Load(file))
                Assert.Equal(2, ex.Data("Process number"))
                Assert.Throws(Of ADwinSystemException)(Sub() sys.Processes(3).Delay = 0)
                Assert.Throws(Of System.IO.FileNotFoundException)(Sub() sys.Processes(1).Load(Path.Combine(dir, "Missing.T91")))
            End Using
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub AnExceptionKeepsItsErrorNumberWhenSerialized()
        ' A round trip through BinaryFormatter shows that ErrorNumber is part of the serialized
        ' state.
        Dim f As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Using m As New MemoryStream()
            f.Serialize(m, New ADwinSystemException(5))
            m.Position = 0
            Assert.Equal(5, CType(f.Deserialize(m), ADwinSystemException).ErrorNumber)
        End Using
    End Sub

End Class

''' <summary>
''' The mapping must hold in both directions for each listed type.
''' </summary>
Public Class DataTypeTests

    <Theory>
    <InlineData(TypeCode.Byte, DataTypes.ADwinType.Int8)>
    <InlineData(TypeCode.Int16, DataTypes.ADwinType.Int16)>
    <InlineData(TypeCode.Int32, DataTypes.ADwinType.Int32)>
    <InlineData(TypeCode.Int64, DataTypes.ADwinType.Int64)>
    <InlineData(TypeCode.Single, DataTypes.ADwinType.Single)>
    <InlineData(TypeCode.Double, DataTypes.ADwinType.Double)>
    <InlineData(TypeCode.String, DataTypes.ADwinType.String)>
    Public Sub TypeCodesAndDeviceTypesConvertBothWays(code As TypeCode, adwinType As DataTypes.ADwinType)
        ' Each pair converts both ways. TypeCodeToAlreViaType gives the same number as the ADwin
        ' code.
        Assert.Equal(adwinType, DataTypes.TypeCodeToADwinType(code))
        Assert.Equal(code, DataTypes.ADwinTypeToTypeCode(adwinType))
        ' Both names of the device codes carry the same numbers.
        Assert.Equal(CInt(adwinType), CInt(DataTypes.TypeCodeToAlreViaType(code)))
    End Sub

    <Fact>
    Public Sub LongReadsAsInt32AndUnlistedTypesAreRefused()
        ' Long maps to Int32, so it does not convert back to itself. Boolean and code 0 are not in
        ' the mapping and throw NotSupportedException.
        Assert.Equal(TypeCode.Int32, DataTypes.ADwinTypeToTypeCode(DataTypes.ADwinType.Long))
        Assert.Throws(Of NotSupportedException)(Function() DataTypes.TypeCodeToADwinType(TypeCode.Boolean))
        Assert.Throws(Of NotSupportedException)(Function() DataTypes.ADwinTypeToTypeCode(CType(0, DataTypes.ADwinType)))
    End Sub

End Class
