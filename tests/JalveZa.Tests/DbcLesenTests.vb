Imports JalveZa

''' <summary>The .dbc reading rules of DateiLesen.Lese_CANDb (what ladeCANdb takes from Candbfiles(0)).</summary>
Public Class DbcLesenTests

    ''' <summary>
    ''' Writes the text to t.dbc, parses it with Lese_CANDb, and requires return code 0 and exactly
    ''' one Quellfile carrying the given path. Every parsing test below goes through here.
    ''' </summary>
    Private Shared Function Lies(ByVal strText As String) As Quellfelder.Quellfile
        Dim datei As String = Path.Combine(Ordner(), "t.dbc")
        File.WriteAllText(datei, strText)
        Dim l As New ArrayList
        Assert.Equal(0, DateiLesen.Lese_CANDb(datei, l))
        Assert.Single(l)
        Dim q As Quellfelder.Quellfile = CType(l(0), Quellfelder.Quellfile)
        Assert.Equal(datei, q.strFileName)
        Return q
    End Function

    ''' <summary>
    ''' Casts the untyped ArrayList so the asserts can index and project it.
    ''' </summary>
    Private Shared Function Units(ByVal q As Quellfelder.Quellfile) As List(Of Quellfelder.QuellUnit)
        Return q.arlUnit.Cast(Of Quellfelder.QuellUnit).ToList()
    End Function

    Private Shared Function Msgs(ByVal u As Quellfelder.QuellUnit) As List(Of Quellfelder.QuellMessage)
        Return u.arlMessage.Cast(Of Quellfelder.QuellMessage).ToList()
    End Function

    <Fact>
    Public Sub Knoten_UndSender_WerdenUnits()
        ' Units follow the BU_ list in order. A sender missing from that list (Vector__XXX) is
        ' appended after them. Each message lands in its sender's unit in file order, so A gets
        ' none and B gets M1 and M3.
        Dim q = Lies("BU_: A B" & vbLf & "BO_ 1 M1: 8 B" & vbLf & "BO_ 2 M2: 8 Vector__XXX" & vbLf & "BO_ 3 M3: 8 B" & vbLf)
        Assert.Equal({"A", "B", "Vector__XXX"}, Units(q).Select(Function(u) u.BusUnitName).ToArray())
        Assert.Empty(Units(q)(0).arlMessage)
        Assert.Equal({"M1", "M3"}, Msgs(Units(q)(1)).Select(Function(m) m.MsgName).ToArray())
    End Sub

    <Fact>
    Public Sub ErweiterteKennung_Bit31()
        ' 2566844926 is &H98FEF1FE. Bit 31 marks the extended frame, so VectorId drops that bit
        ' (&H18FEF1FE) and the format is 1, while strId keeps the decimal text. 2047 has bit 31
        ' clear and gets format 0.
        Dim q = Lies("BO_ 2566844926 X: 8 A" & vbLf & "BO_ 2047 Y: 3 A" & vbLf)
        Dim x = Msgs(Units(q)(0))(0), y = Msgs(Units(q)(0))(1)
        Assert.Equal("2566844926", x.strId)
        Assert.Equal(&H18FEF1FE, x.VectorId)
        Assert.Equal(1L, x.MessageFrameFormat)
        Assert.Equal(2047, y.VectorId)
        Assert.Equal(0L, y.MessageFrameFormat)
        Assert.Equal(CByte(3), y.DLC)
    End Sub

    <Fact>
    Public Sub Signale_ByteOrderVorzeichenFaktorGrenzenEinheit()
        ' SG_ fields are start|length@order sign (factor,offset) [min|max] "unit" receivers.
        ' Motorola holds the order digit as written (@1 gives 1, @0 gives 0). 1E3 reads as 1000.
        Dim q = Lies("BO_ 10 M: 8 A" & vbLf &
                     " SG_ Intel : 3|10@1- (0.5,-12.25) [-100|1E3] ""km/h"" B,C" & vbLf &
                     " SG_ Moto : 7|16@0+ (2,0) [0|131070] """" B" & vbLf & vbLf &
                     " SG_ Fremd : 0|1@1+ (1,0) [0|1] """" B" & vbLf)
        Dim sigs = Msgs(Units(q)(0))(0).arlSignals.Cast(Of Quellfelder.QuellSignal).ToList()
        ' A signal after a blank line belongs to no message.
        Assert.Equal(2, sigs.Count)
        ' SignalCount matches the list, so the signal after the blank line is dropped from both.
        Assert.Equal(2, Msgs(Units(q)(0))(0).SignalCount)
        Dim i = sigs(0), m = sigs(1)
        Assert.Equal(3, i.SBit) : Assert.Equal(10, i.bits)
        Assert.Equal(CByte(1), i.Motorola) : Assert.Equal(CByte(0), m.Motorola)
        Assert.Equal(0, i.Typ) : Assert.Equal(1, m.Typ)
        Assert.Equal(0.5, i.Factor) : Assert.Equal(-12.25, i.Offset)
        Assert.Equal(-100.0, i.SignalMinValue) : Assert.Equal(1000.0, i.SignalMaxValue)
        Assert.Equal("km/h", i.Unitstr) : Assert.Equal("", m.Unitstr)
    End Sub

    <Fact>
    Public Sub Multiplex_UndWerttypen()
        ' "M" marks the multiplexer (ModeDependent 0), and "mN" marks a signal valid for mode N.
        ' The SIG_VALTYPE_ lines come after the signals and still switch S2 to float and S3 to
        ' double.
        Dim q = Lies("BO_ 5 M: 8 A" & vbLf & " SG_ Sel M : 0|8@1+ (1,0) [0|3] """" B" & vbLf &
                     " SG_ S2 m2 : 8|32@1+ (1,0) [0|0] """" B" & vbLf & " SG_ S3 m3 : 8|32@1- (1,0) [0|0] """" B" & vbLf &
                     "SIG_VALTYPE_ 5 S2 : 1;" & vbLf & "SIG_VALTYPE_ 5 S3 : 2;" & vbLf)
        Dim sigs = Msgs(Units(q)(0))(0).arlSignals.Cast(Of Quellfelder.QuellSignal).ToList()
        Assert.Equal(CByte(0), sigs(0).ModeDependent)
        Assert.Equal(CByte(1), sigs(1).ModeDependent)
        Assert.Equal(2, sigs(1).ModeValue)
        Assert.Equal(3, sigs(2).ModeValue)
        Assert.Equal(gin_dll.DBCsignaltypes.DST_Float, CType(sigs(1).Typ, gin_dll.DBCsignaltypes))
        Assert.Equal(gin_dll.DBCsignaltypes.DST_Double, CType(sigs(2).Typ, gin_dll.DBCsignaltypes))
    End Sub

    <Fact>
    Public Sub Kommentare_AuchUeberMehrereZeilen()
        ' The lines here end in CRLF. The two-line message comment comes back joined by a bare LF.
        ' The comment on an unknown signal is skipped and reading goes on, so BO_ 8 still becomes
        ' a message.
        Dim q = Lies("BU_: A" & vbCrLf & "BO_ 7 M: 8 A" & vbCrLf & "CM_ BU_ A ""Knoten A"";" & vbCrLf &
                     "CM_ BO_ 7 ""erste" & vbCrLf & "zweite"";" & vbCrLf & "CM_ SG_ 7 X ""nichts"";" & vbCrLf & "BO_ 8 N: 1 A" & vbCrLf)
        Assert.Equal("Knoten A", Units(q)(0).strComment)
        Assert.Equal("erste" & vbLf & "zweite", Msgs(Units(q)(0))(0).Comment)
        Assert.Equal("N", Msgs(Units(q)(0))(1).MsgName)
    End Sub

    <Fact>
    Public Sub FehlendeDatei_LeeresQuellfileUndFehlercode()
        ' A missing file returns -1, and the earlier "alt" entry is gone: the list holds one
        ' Quellfile with the path and no units.
        Dim l As New ArrayList From {"alt"}
        Dim datei As String = Path.Combine(Ordner(), "fehlt.dbc")
        Assert.Equal(-1, DateiLesen.Lese_CANDb(datei, l))
        Dim q As Quellfelder.Quellfile = CType(l.Cast(Of Object).Single(), Quellfelder.Quellfile)
        Assert.Equal(datei, q.strFileName)
        Assert.Empty(q.arlUnit)
    End Sub

End Class
