' Keeps a case-insensitive symbol table of declared Subs, Functions, Dims, Defines, Consts, Labels
' and Includes, and turns its entries into text. Each name maps to a list of ClassStrukturEintrag
' entries. Each entry can render itself as a BASIC declaration, a C prototype or call, a Lib
' declaration or call, a tooltip or an insert text, recursing into its parameter entries. The
' outer class filters entries by hidden flag, locality, processor flag and line range, and uses
' them to fill completion lists, parameter info, a list view, or a line-aligned Lib info file.
' Entries must be added through Eintragen so that the lowercase key matches the entry's name.
Namespace ADbasic6

Public Class ClassStruktur

    ''' <summary>
    ''' Holds a display text, an insert text and a description, all set once by the constructor.
    ''' </summary>
    Public Class CodeS

        Public Anzeigetext As String

        Public EinfuegeText As String

        Public Beschreibung As String

        Public Sub New(ByVal Anzeigetext As String, ByVal EinfuegeText As String, ByVal Beschreibung As String)

            Me.Anzeigetext = Anzeigetext
            Me.EinfuegeText = EinfuegeText
            Me.Beschreibung = Beschreibung

        End Sub

    End Class

    ''' <summary>
    ''' Kinds of symbols an entry can describe; the bracketed names are VB keywords used as member
    ''' names.
    ''' </summary>
    Public Enum eStrukturEintragTyp
        [Function]
        [Sub]
        Define
        [Dim]
        include
        Label
        [const]
    End Enum



    ''' <summary>
    ''' One declared symbol. A Sub or Function holds its parameters as nested Dim entries with
    ''' isParameter set, and every rendering method walks that list in order.
    ''' </summary>
    Public Class ClassStrukturEintrag

        Public EintragTyp As ClassStruktur.eStrukturEintragTyp

        ''' <summary>
        ''' Stays Nothing until the first Parameter_eintragen call, so every renderer checks for
        ''' Nothing before looping.
        ''' </summary>
        Public Parameter As List(Of ClassStrukturEintrag) = Nothing

        Public RueckgabeTyp As String

        Public Name As String

        Public Wert As String
        ''' <summary>
        ''' VonZeile/BisZeile give the line range where the symbol is visible; -1 means no range, so
        ''' the symbol counts as visible everywhere. inListe, sucheEintraege and erzeugeListe treat
        ''' the range ends slightly differently.
        ''' </summary>
        Public VonZeile As Integer = -1
        Public BisZeile As Integer = -1
        ''' <summary>
        ''' Array size text; when not empty it is written in brackets after the name.
        ''' </summary>
        Public Groesse As String = ""
        Public Typ As String
        ''' <summary>
        ''' For parameters Typ2 goes before the name; for ordinary Dims it is appended as a second
        ''' "As" clause.
        ''' </summary>
        Public Typ2 As String '' weiterer type
        Public At As String
        Public Array As Boolean = False
        ''' <summary>
        ''' Hidden entries are always skipped by erzeugeListe, SchreibeLIB_Info and
        ''' InListViewEintragen, but lookups let them through for a system include or when
        ''' AdwinParser.BinAdwinSuper is set.
        ''' </summary>
        Public Hide As Boolean = False
        ''' <summary>
        ''' Local entries are skipped whenever the caller passes Local = False.
        ''' </summary>
        Public Local As Boolean = False
        Public ZeilenNr As Integer = 0

        ''' <summary>
        ''' "Lib_" for Lib entries, otherwise empty, and put in front of "Function"/"Sub" in
        ''' declarations and tooltips.
        ''' </summary>
        Public LibText As String = ""


        Public isLIB As Boolean = False
        Public isParameter As Boolean = False
        ''' <summary>
        ''' Copied from the shared flag at construction, so the shared flag must be set before
        ''' entries are created; changing it later does not affect existing entries. Entries with
        ''' False are filtered out of the completion, lookup, Lib info and list-view paths.
        ''' </summary>
        Public isFuerDiesenProzessor As Boolean
        Public Shared SharedFuerDiesenProzessor As Boolean

        ''' <summary>
        ''' Source of the marker line (C_Zeile) read by the C_is* checks and of the description
        ''' texts; may be Nothing, in which case every check returns False.
        ''' </summary>
        Public InfoTexte As ClassInfoTexte = Nothing

#Region "funktion klick"


        ''' <summary>
        ''' Case-insensitive substring test on the marker line, so any occurrence of IGNORE counts,
        ''' even inside a longer word.
        ''' </summary>
        Function C_isIgnore() As Boolean

            If InfoTexte Is Nothing Then Return False

            Dim zeile = InfoTexte.C_Zeile.ToUpper

            If zeile.IndexOf("IGNORE") > -1 Then Return True

            Return False

        End Function

        ''' <summary>
        ''' Unlike the other checks, this one needs the word enclosed in semicolons: ";low;"
        ''' matches, but a bare "LOW" does not.
        ''' </summary>
        Function C_isLOW() As Boolean

            If InfoTexte Is Nothing Then Return False

            Dim zeile = InfoTexte.C_Zeile.ToUpper

            If zeile.IndexOf(";LOW;") > -1 Then Return True

            Return False

        End Function

        Function C_isInFinish() As Boolean

            If InfoTexte Is Nothing Then Return False

            Dim zeile = InfoTexte.C_Zeile.ToUpper

            If zeile.IndexOf("FINISH") > -1 Then Return True

            Return False

        End Function

        ''' <summary>
        ''' General case-insensitive substring test. Callers use it for markers such as ";P2:F;"
        ''' (parameter 2 is float), ";P2:BR;" (parameter 2 is by reference) or ";R:F;" (float
        ''' return).
        ''' </summary>
        Function C_isAusdruck(ByVal txt As String) As Boolean

            If InfoTexte Is Nothing Then Return False

            Dim zeile = InfoTexte.C_Zeile.ToUpper

            If zeile.IndexOf(txt.ToUpper) > -1 Then Return True

            Return False

        End Function
#End Region

        ''' <summary>
        ''' isLIB only sets the "Lib_" prefix and the flag; the processor flag is taken from the
        ''' shared value at this moment.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal eTyp As eStrukturEintragTyp, ByVal ZeilenNr As Integer, Optional ByVal isLIB As Boolean = False)

            Me.EintragTyp = eTyp
            Me.Name = Name
            Me.ZeilenNr = ZeilenNr
            If isLIB = True Then
                Me.LibText = "Lib_"

            End If
            Me.isLIB = isLIB
            Me.isFuerDiesenProzessor = ClassStrukturEintrag.SharedFuerDiesenProzessor
        End Sub

        ''' <summary>
        ''' Nothing is ignored. The list is created on first use, and the order of calls fixes the
        ''' parameter order that the PNr numbering in the C and Lib renderers relies on.
        ''' </summary>
        Public Sub Parameter_eintragen(ByVal cs As ClassStrukturEintrag)

            If cs Is Nothing Then Exit Sub
            If Parameter Is Nothing Then Parameter = New List(Of ClassStrukturEintrag)
            Parameter.Add(cs)
        End Sub


        ''' <summary>
        ''' Returns an empty string for every kind except Function and Sub.
        ''' </summary>
        Public Function AsSubFunctionName() As String

            Select Case EintragTyp
                Case eStrukturEintragTyp.Function
                    Return LibText + "Function " + Name

                Case eStrukturEintragTyp.Sub
                    Return LibText + "Sub " + Name
            End Select

            Return ""

        End Function

        ''' <summary>
        ''' Renders the BASIC declaration. Example: a Function "Foo" with parameters a and b and
        ''' RueckgabeTyp "Long" gives "Function Foo(a, b) As Long", or "Lib_Function Foo(a, b) As
        ''' Long" for a Lib entry. Include entries give "".
        ''' </summary>
        Public Function AsFileString() As String

            Dim S As String = ""

            Select Case EintragTyp

                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub

                    S = LibText + If(EintragTyp = ClassStruktur.eStrukturEintragTyp.Function, "Function ", "Sub ") + Name + "("

                    ' C counts the parameters already written, so a separator follows every
                    ' parameter except the last.
                    Dim C As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each cp As ClassStruktur.ClassStrukturEintrag In Parameter
                            C += 1
                            S += cp.AsFileString

                            If C < Parameter.Count Then S += ", "
                        Next
                    End If

                    S += If(EintragTyp = eStrukturEintragTyp.Function, ") As " + RueckgabeTyp, ")")

                Case eStrukturEintragTyp.Dim

                    ' Parameter form: optional Typ2 prefix, name, "[]" for arrays, then " AS Typ"
                    ' when Typ is set, e.g. "x AS Long". It returns early, so the Dim form below
                    ' never applies to parameters.
                    If isParameter Then
                        ' PARAMETER
                        If Array Then

                            If Me.Typ2 <> "" Then
                                S = Typ2 + " " + Name + "[]"
                            Else
                                S = Name + "[]"
                            End If

                        Else
                            If Me.Typ2 <> "" Then
                                S = Typ2 + " " + Name
                            Else
                                S = Name
                            End If

                        End If

                        If Typ <> "" Then S += " AS " + Typ

                        Return S
                    End If

                    '' SONST
                    If Array Then
                        ' Trailing space is trimmed away before a size is added. Example:
                        ' non-array "buf", Groesse "100", Typ "Long", At "" gives "Dim buf[100] As
                        ' Long".
                        S = "Dim " + Name + "[] "
                    Else
                        S = "Dim " + Name + " "
                    End If


                    If Groesse <> "" Then
                        S = S.Trim + "[" + Groesse + "] "
                    End If

                    S += "As " + Typ
                    If Typ2 <> "" Then S += " As " + Typ2
                    If At <> "" Then S += " At " + At

                Case eStrukturEintragTyp.Define

                    S = "#Define " + Name + " " + Wert

                Case eStrukturEintragTyp.const
                    S = "#Const " + Name + " " + Wert

                Case eStrukturEintragTyp.Label

                    S = "Label " + Name

            End Select


            Return S

        End Function


        ''' <summary>
        ''' Builds a C prototype (mitTyp True) or a C call statement for a Sub/Function, recursing
        ''' into the parameters. o is the entry whose marker line holds the per-parameter flags, and
        ''' PNr is the number of the first parameter. With Parametergross, names are uppercased and
        ''' prefixed, and the matching Dim and initialisation lines are added to Param and Init.
        ''' </summary>
        Public Function As_CAufruf(ByVal Parametergross As Boolean, ByVal Param As List(Of String), ByVal Init As List(Of String), ByVal mitTyp As Boolean, ByVal o As ClassStrukturEintrag, ByVal PNr As Integer, Optional ByVal ByrefInfos As List(Of cADwinC_Info.cFunctionInfo.ByRefInfo) = Nothing) As String

            Dim S As String = ""

            Select Case EintragTyp

                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub


                    If mitTyp Then
                        ' Functions map to "int", Subs to "void". In the call form a Function
                        ' becomes "return Foo(...)".
                        S = If(EintragTyp = eStrukturEintragTyp.Function, "int ", "void ") + Name + "("

                    Else
                        S = If(EintragTyp = eStrukturEintragTyp.Function, "return ", "") + Name + "("
                    End If


                    Dim C As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each cp As ClassStruktur.ClassStrukturEintrag In Parameter
                            C += 1
                            S += cp.As_CAufruf(Parametergross, Param, Init, mitTyp, o, PNr, ByrefInfos)
                            ' PNr is passed by value, so incrementing it here only numbers this
                            ' call's parameters: the first parameter gets the caller's PNr, the
                            ' second PNr+1, and so on.
                            PNr += 1
                            If C < Parameter.Count Then S += ", "
                        Next
                    End If

                    S += ")"

                Case eStrukturEintragTyp.Dim

                    ' Example: with PNr = 2 and ";P2:F;;P2:BR;" on o's marker line, the parameter
                    ' is a float passed by reference.
                    Dim IsFloat As Boolean = o.C_isAusdruck(";P" + PNr.ToString + ":F;")
                    Dim isRef As Boolean = o.C_isAusdruck(";P" + PNr.ToString + ":BR;")

                    Dim N As String = If(Parametergross, Name.ToUpper, Name)

                    '' File info für Funktions info in online hilfe

                    If mitTyp And isRef Then
                        If ByrefInfos IsNot Nothing Then
                            Dim Inf As New cADwinC_Info.cFunctionInfo.ByRefInfo
                            Inf.ParameterNr = PNr
                            Inf.ParameterName = Name
                            ByrefInfos.Add(Inf)
                        End If
                    End If


                    ' Only parameter Dims produce text here; an ordinary Dim falls through to Exit
                    ' Select and returns "".
                    If isParameter Then
                        ' Parameter von einer Subroutine
                        If Array Then

                            If IsFloat Then
                                S += If(mitTyp, "float* ", "") + If(Parametergross, "PFA_", "") + N

                            Else
                                S += If(mitTyp, "int* ", "") + If(Parametergross, "PIA_", "") + N
                            End If

                        Else
                            ' A parameter literally named String, in any case, is treated as a
                            ' char pointer.
                            Select Case N.ToUpper
                                Case "STRING"
                                    S += If(mitTyp, "char* ", "") + If(Parametergross, "PS_", "") + N
                                Case Else

                                    ' By-value scalars become "const int x"; by-reference ones
                                    ' become "int* x" with no const. Example: mitTyp, by
                                    ' reference, not float, Parametergross False, Name "cnt" gives
                                    ' "int* cnt".
                                    Dim c = "const "
                                    Dim s2 = " "
                                    If isRef Then
                                        s2 = "* "
                                        c = ""
                                    End If



                                    If IsFloat Then
                                        S += If(mitTyp, c + "float" + s2, "") + If(Parametergross, "PF_", "") + N
                                    Else
                                        S += If(mitTyp, c + "int" + s2, "") + If(Parametergross, "PI_", "") + N
                                    End If
                            End Select
                        End If

                        ' The BASIC Dim line and the initialisation line for the same parameter
                        ' are built regardless of Parametergross, but they are stored only when it
                        ' is set. Arrays always get a fixed size of 600.
                        Dim DimString As String = ""
                        Dim InitString As String = ""

                        If Name.ToUpper.StartsWith("SOURCE") Then DimString = ""

                        If Array Then
                            If IsFloat Then
                                DimString = "Dim " + If(Parametergross, "PFA_", "") + Name.ToUpper + "[600] as float"
                            Else
                                DimString = "Dim " + If(Parametergross, "PIA_", "") + Name.ToUpper + "[600] as long"
                            End If
                        Else

                            Select Case N.ToUpper
                                Case "STRING"
                                    DimString = "Dim " + If(Parametergross, "PS_", "") + N.ToUpper + "[10] as String"

                                Case Else
                                    If IsFloat Then
                                        DimString = "Dim " + If(Parametergross, "PF_", "") + Name.ToUpper + " as float"
                                        InitString = "PF_" + Name.ToUpper + " = 1"
                                    Else
                                        DimString = "Dim " + If(Parametergross, "PI_", "") + Name.ToUpper + " as long"
                                        InitString = "PI_" + Name.ToUpper + " = 1"
                                    End If
                            End Select
                        End If


                        ' IndexOf keeps each Dim or Init line only once, so a parameter name
                        ' shared by several routines is declared once. Example: "Dim PI_CNT as
                        ' long" and "PI_CNT = 1".
                        If Parametergross Then
                            If DimString <> "" Then
                                If Param.IndexOf(DimString) < 0 Then Param.Add(DimString)
                            End If

                            If InitString <> "" Then
                                If Init.IndexOf(InitString) < 0 Then Init.Add(InitString)
                            End If
                        End If

                        Return S

                    End If



                    Exit Select
                Case eStrukturEintragTyp.Define

                    S = "#Define " + Name + " " + Wert
                    Exit Select
            End Select


            Return S

        End Function


        ''' <summary>
        ''' Builds the Lib wrapper declaration "Lib_Function Name_(…) as type". Parameters are
        ''' numbered from PNr as in As_CAufruf. Example: Foo(a, b) with ";P1:F;" and ";P2:BR;" gives
        ''' "Lib_Function Foo_(byval a as float, byref b as long) as long".
        ''' </summary>
        Public Function as_LibDeklaration(ByVal o As ClassStrukturEintrag, ByVal PNr As Integer) As String

            Dim Typ As String = "float"

            Dim S As String = ""

            Select Case EintragTyp

                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub


                    S = If(EintragTyp = eStrukturEintragTyp.Function, "Lib_Function ", "Lib_Sub ") + Name + "_("

                    Dim C As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each cp As ClassStruktur.ClassStrukturEintrag In Parameter
                            C += 1
                            S += cp.as_LibDeklaration(o, PNr)
                            PNr += 1
                            If C < Parameter.Count Then S += ", "
                        Next
                    End If

                    S += ")"

                    ' The return type is long by default. ";R:F;" turns it into float, and
                    ' ";R:F32;" is checked last, so it wins if both markers are present.
                    If EintragTyp = eStrukturEintragTyp.Function Then
                        Dim end_ As String = " as long"
                        If o.C_isAusdruck(";R:F;") Then end_ = " as float"
                        If o.C_isAusdruck(";R:F32;") Then end_ = " as float32"

                        S += end_
                    End If

                    Exit Select

                Case eStrukturEintragTyp.Dim

                    Dim IsFloat As Boolean = o.C_isAusdruck(";P" + PNr.ToString + ":F;")
                    Dim isRef As Boolean = o.C_isAusdruck(";P" + PNr.ToString + ":BR;")


                    ' ";Pn:F32;" makes the parameter float even without ";Pn:F;" and switches the
                    ' type name from float to float32.
                    If o.C_isAusdruck(";P" + PNr.ToString + ":F32;") Then
                        IsFloat = True
                        Typ = "float32"
                    End If


                    Dim Name_ As String = Name
                    ' CAN_MSG and DATA, in any case, get a trailing underscore. as_LibAufruf
                    ' applies the same rule, so the declaration and the call use the same name.
                    If Name_.ToUpper = "CAN_MSG" Then Name_ += "_"
                    If Name_.ToUpper = "DATA" Then Name_ += "_"

                    If isParameter Then

                        ' Parameter von einer Subroutine
                        If Array Then

                            ' Arrays and String parameters are always byref; scalars are byref
                            ' only with the ";Pn:BR;" marker. A non-parameter Dim returns "".
                            If IsFloat Then
                                Return "byref " + Name_ + "[] as " + Typ ' "float_ptr"
                            Else
                                Return "byref " + Name_ + "[] as long" ' "long_ptr"
                            End If

                        Else

                            Select Case Name_.ToUpper
                                Case "STRING"
                                    Return "byref " + Name_ + " as String" '"char_ptr"
                                Case Else
                                    If IsFloat Then
                                        Return If(isRef, "byref ", "byval ") + Name_ + " as " + Typ '"Float"
                                    Else
                                        Return If(isRef, "byref ", "byval ") + Name_ + " as long" '"Long"
                                    End If
                            End Select

                        End If

                    End If


                    Exit Select
                Case eStrukturEintragTyp.Define

                    S = "#Define " + Name + " " + Wert
                    Exit Select
            End Select


            Return S

        End Function


        ''' <summary>
        ''' Builds the body call of the Lib wrapper. Example: Function Foo with parameters a and
        ''' data gives "Foo_ = Foo(a, data_)"; a Sub gives "Foo(a, data_)". Parameters render as
        ''' their names only.
        ''' </summary>
        Public Function as_LibAufruf(ByVal o As ClassStrukturEintrag, ByVal PNr As Integer) As String

            Dim S As String = ""

            Select Case EintragTyp

                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub

                    S = If(EintragTyp = eStrukturEintragTyp.Function, Name + "_ = ", "") + Name + "("

                    Dim C As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each cp As ClassStruktur.ClassStrukturEintrag In Parameter
                            C += 1
                            S += cp.as_LibAufruf(o, PNr)
                            PNr += 1
                            If C < Parameter.Count Then S += ", "
                        Next
                    End If

                    S += ")"

                Case eStrukturEintragTyp.Dim

                    Dim Name_ As String = Name
                    If Name_.ToUpper = "CAN_MSG" Then Name_ += "_"
                    If Name_.ToUpper = "DATA" Then Name_ += "_"

                    Return Name_
                Case eStrukturEintragTyp.Define
                    S = "#Define " + Name + " " + Wert
            End Select


            Return S

        End Function



        ''' <summary>
        ''' Builds a tooltip with two parts: a Parser-typed signature part, then an HTML part
        ''' holding Zeileninfo and any descriptive text. Include entries and unknown kinds yield an
        ''' empty (Leer) tooltip.
        ''' </summary>
        Public Function AsTooltipString(ByVal P As AdwinParser, ByVal str As ClassStruktur, Optional ByVal Zeileninfo As String = "") As ADwinToolTipInfo

            Dim S As String = ""

            Select Case EintragTyp

                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub

                    If EintragTyp = eStrukturEintragTyp.Function Then
                        S = LibText + "Function " + Name
                    Else
                        S = LibText + "Sub " + Name
                    End If


                    ' Parameters are rendered with AsFileString, so the signature matches the
                    ' declaration text, e.g. "Sub Foo(a AS Long)".
                    S += "("

                    Dim C As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each cp As ClassStruktur.ClassStrukturEintrag In Parameter
                            C += 1
                            S += cp.AsFileString
                            If C < Parameter.Count Then S += ", "
                        Next
                    End If

                    S += ")"

                    If EintragTyp = eStrukturEintragTyp.Function Then S += " As " + RueckgabeTyp

                    Dim Tool As New ADwinToolTipInfo(S, ADwinToolTipInfo.eTyp.Parser, P)
                    ' The HTML part starts with Zeileninfo, and the entry's description is
                    ' appended on a new line only when it is not empty.
                    S = Zeileninfo
                    If InfoTexte IsNot Nothing Then
                        Dim txt As String = InfoTexte.Beschreibung
                        If txt <> "" Then S += vbNewLine + txt
                    End If

                    Tool.Anhaengen(New ADwinToolTipInfo(S, ADwinToolTipInfo.eTyp.HTML, P))


                    Return Tool

                Case eStrukturEintragTyp.Dim

                    ' Parameter tooltips carry only Zeileninfo in the HTML part, without the info
                    ' text lines. S is still empty here, so "+=" acts as an assignment.
                    If isParameter Then
                        ' Parameter

                        If Array Then

                            If Me.Typ2 <> "" Then
                                S = Typ2 + " " + Name + "[]"
                            Else
                                S += Name + "[]"
                            End If


                        Else

                            If Me.Typ2 <> "" Then
                                S = Typ2 + " " + Name
                            Else
                                S += Name
                            End If
                        End If

                        If Typ <> "" Then S += " As " + Typ


                        Dim T As New ADwinToolTipInfo(S, ADwinToolTipInfo.eTyp.Parser, P)
                        T.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))
                        Return T
                    End If

                    ' Sonst


                    If Array Then
                        S = "Dim " + Name + "[] "
                    Else
                        S = "Dim " + Name + " "
                    End If


                    If Groesse <> "" Then
                        ' TrimEnd drops the trailing space before the size, giving e.g. "Dim
                        ' buf[100] As Long" as in AsFileString.
                        S = S.TrimEnd() + "[" + Groesse + "] "
                    End If

                    S += "As " + Typ
                    If Typ2 <> "" Then S += " As " + Typ2
                    If At <> "" Then S += " At " + At

                    ' Ordinary Dims, Defines and Consts append all info text lines under
                    ' Zeileninfo; Labels get Zeileninfo alone.
                    If Me.InfoTexte IsNot Nothing Then
                        Dim z As String = Me.InfoTexte.AlleZeilen

                        If z <> "" Then Zeileninfo += vbNewLine + z
                    End If

                    Dim T2 As New ADwinToolTipInfo(S, ADwinToolTipInfo.eTyp.Parser, P)
                    T2.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))
                    Return T2

                Case eStrukturEintragTyp.Define
                    S = "#Define " + Name + " " + Wert

                    If Me.InfoTexte IsNot Nothing Then
                        Dim z As String = Me.InfoTexte.AlleZeilen

                        If z <> "" Then Zeileninfo += vbNewLine + z
                    End If

                    Dim T2 As New ADwinToolTipInfo(S, ADwinToolTipInfo.eTyp.Parser, P)
                    T2.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))
                    Return T2

                Case eStrukturEintragTyp.const
                    S = "#Const " + Name + " " + Wert


                    If Me.InfoTexte IsNot Nothing Then
                        Dim z As String = Me.InfoTexte.AlleZeilen

                        If z <> "" Then Zeileninfo += vbNewLine + z
                    End If

                    Dim T2 As New ADwinToolTipInfo(S, ADwinToolTipInfo.eTyp.Parser, P)
                    T2.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))
                    Return T2

                Case eStrukturEintragTyp.Label
                    S = "Label " + Name
                    Dim T2 As New ADwinToolTipInfo(S, ADwinToolTipInfo.eTyp.Parser, P)
                    T2.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))


                    Return T2
                Case eStrukturEintragTyp.include


            End Select


            Return New ADwinToolTipInfo("", ADwinToolTipInfo.eTyp.Leer, P)

        End Function


        ''' <summary>
        ''' Text inserted into the editor. Dims render with a trailing space, so Sub Foo with
        ''' parameters a and b gives "Foo(a , b )". Defines, Labels and Consts give the bare name,
        ''' and Include entries give "".
        ''' </summary>
        Public Function AsInsertString() As String

            Dim S As String = ""

            Select Case EintragTyp

                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub


                    S = Name + "("

                    Dim C As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each cp As ClassStruktur.ClassStrukturEintrag In Parameter
                            C += 1
                            S += cp.AsInsertString
                            If C < Parameter.Count Then S += ", "
                        Next
                    End If

                    S += ")"

                Case eStrukturEintragTyp.Dim


                    If Array Then
                        S = Name + "[] "
                    Else
                        S = Name + " "
                    End If


                    If Groesse <> "" Then
                        S = S.Trim + "[" + Groesse + "] "
                    End If

                Case eStrukturEintragTyp.Define, eStrukturEintragTyp.Label, eStrukturEintragTyp.const

                    S = Name

            End Select


            Return S

        End Function
    End Class


    ''' <summary>
    ''' Key is the lowercase name; the value is a List(Of ClassStrukturEintrag) with every entry
    ''' registered under that name, in insertion order. This keeps overloads and scoped duplicates
    ''' and makes lookups case-insensitive.
    ''' </summary>
    Public HT As New Hashtable

    ''' <summary>
    ''' When set, hidden entries pass inListe and sucheEintraege, SystemIncludeText is written first
    ''' by SchreibeLIB_Info, and the list view hides line numbers unless all numbers are requested.
    ''' </summary>
    Public isSystemInclude As Boolean
    Public SystemIncludeText As String = ""

    Private _Filename As String = ""
    Private _Pfad As String = ""


    Public istLibInfo As Boolean = False


    ''' <summary>
    ''' Removes only the entries; file name, path and flags keep their values.
    ''' </summary>
    Public Sub Clear()

        HT.Clear()

    End Sub

    Public Property Filename As String
        Get
            Return _Filename
        End Get
        Set(value As String)

            ' The "INFO" suffix test is case-insensitive and uses the first occurrence, so it only
            ' strips when that occurrence is the last four characters. "MathInfo" becomes "Math"
            ' with istLibInfo True, while "InfoMathInfo" is kept whole with istLibInfo False.
            Dim s = value.ToUpper

            Dim i = s.IndexOf("INFO")
            If i >= 0 AndAlso i = value.Length - 4 Then

                _Filename = value.Substring(0, value.Length - 4)
                Me.istLibInfo = True
            Else
                _Filename = value
                Me.istLibInfo = False
            End If
        End Set
    End Property

    Public Property Pfad As String
        Get
            Return _Pfad
        End Get
        Set(ByVal value As String)
            _Pfad = value
        End Set
    End Property

    ''' <summary>
    ''' Groups entries by lowercase name: the first entry creates the list, and later ones with the
    ''' same name in any case are appended. Value.Name must be set.
    ''' </summary>
    Public Sub Eintragen(ByVal Value As ClassStrukturEintrag)

        Dim h As Object = HT.Item(Value.Name.ToLower)
        Dim l As List(Of ClassStrukturEintrag)

        If h Is Nothing Then
            l = New List(Of ClassStrukturEintrag)
            l.Add(Value)
            HT.Add(Value.Name.ToLower, l)
        Else
            l = h
            l.Add(Value)
        End If

    End Sub

    ''' <summary>
    ''' Answers whether Name is visible at line Zeile and reports the entry's kind through
    ''' StrukturTyp. Function entries return True at once, before StrukturTyp is written. Hidden,
    ''' out-of-scope-local and other-processor entries are skipped. An entry without a line range is
    ''' visible everywhere.
    ''' </summary>
    Public Function inListe(ByVal Name As String, ByRef StrukturTyp As eStrukturEintragTyp, ByVal Zeile As Integer, ByVal Local As Boolean) As Boolean

        Dim Liste As List(Of ClassStrukturEintrag) = HT.Item(Name.ToLower)
        If Liste Is Nothing Then Return False
        Dim E As ClassStrukturEintrag
        For Each E In Liste

            If E.Hide And Not Me.isSystemInclude Then Continue For

            If E.Local AndAlso Not Local Then Continue For
            If Not E.isFuerDiesenProzessor Then Continue For

            If E.EintragTyp = eStrukturEintragTyp.Function Then
                '' immer eingabe
                Return True
            End If

            ' Example for a Dim with VonZeile 10 and BisZeile 20: Zeile 10 gives True, while Zeile
            ' 20 falls outside the half-open range and the loop moves on.
            StrukturTyp = E.EintragTyp
            If E.VonZeile >= 0 Then
                If E.EintragTyp = eStrukturEintragTyp.Sub Then

                    ' A Sub with a range is not reported strictly inside its own body. Example for
                    ' range 10..20: Zeile 15 skips it, while Zeile 10 or 25 returns True.
                    If Name.ToLower = E.Name.ToLower Then
                        '' Nur in Subgrenzen ausgeben
                        If Zeile > E.VonZeile And Zeile < E.BisZeile Then Continue For
                        Return True

                    End If

                End If

                '' For all types
                If Zeile >= E.VonZeile And Zeile < E.BisZeile Then Return True

            Else
                '' ausgeben bis Ende des Dokumentes
                Return True
            End If

        Next


        Return False
    End Function


    ''' <summary>
    ''' Collects every visible entry for Name at line Zeile, using the same range rules as inListe;
    ''' scoped Function entries are always included. Unlike inListe, the Local flag is not checked.
    ''' Returns Nothing, not an empty list, when nothing qualifies.
    ''' </summary>
    Public Function sucheEintraege(ByVal Name As String, ByVal Zeile As Integer) As List(Of ClassStrukturEintrag)

        Dim L As New List(Of ClassStrukturEintrag)

        Dim Liste As List(Of ClassStrukturEintrag) = HT.Item(Name.ToLower)

        If Liste Is Nothing Then Return Nothing

        Dim E As ClassStrukturEintrag
        For Each E In Liste


            If E.Hide And Not Me.isSystemInclude Then Continue For

            If Not E.isFuerDiesenProzessor Then Continue For

            If E.VonZeile >= 0 Then

                If E.EintragTyp = eStrukturEintragTyp.Sub Then
                    If Name.ToLower = E.Name.ToLower Then
                        '' Nur in Subgrenzen ausgeben
                        If Zeile > E.VonZeile And Zeile < E.BisZeile Then
                        Else
                            L.Add(E)
                        End If
                        Continue For
                    End If
                ElseIf E.EintragTyp = eStrukturEintragTyp.Function Then
                    L.Add(E)
                    Continue For
                End If


                If Zeile >= E.VonZeile And Zeile < E.BisZeile Then
                    L.Add(E)
                End If
            Else
                L.Add(E)
            End If

        Next

        If L.Count > 0 Then Return L

        Return Nothing

    End Function


    ''' <summary>
    ''' Adds completion entries whose lowercase name starts with Text; an empty or blank Text
    ''' matches every name. Zeile = -1 means a global context, where ranged Defines, Dims, Labels
    ''' and Consts are left out. Otherwise Subs are hidden within their inclusive range, and ranged
    ''' symbols appear only within theirs. Example: Text "ad" matches the key "adc_read".
    ''' </summary>
    Public Function erzeugeListe(ByVal members As AdwinParser.ADwinListMembers,
                                     ByVal Text As String,
                                     ByVal Zeile As Integer, ByVal P As AdwinParser, ByVal Local As Boolean) As Integer

        '' enthält wort
        Dim Arr As Integer = 0


        Text = Text.ToLower


        Dim e As IDictionaryEnumerator = HT.GetEnumerator


        While e.MoveNext


            Dim DE As DictionaryEntry = e.Current
            Dim name As String = DE.Key

            ' Check erstes Zeichen

            If Text.Trim.Length > 0 Then
                If Not name.StartsWith(Text.ToLower) Then Continue While
            End If


            Dim l As List(Of ClassStrukturEintrag) = DE.Value

            For Each S As ClassStrukturEintrag In l

                ' nicht anzeigen
                If S.Hide Then Continue For

                If S.Local AndAlso Not Local Then Continue For
                If Not S.isFuerDiesenProzessor Then Continue For


                If Zeile <> -1 Then

                    ' Check auf Subsichtbarkeit

                    Select Case S.EintragTyp

                        Case ClassStruktur.eStrukturEintragTyp.Sub

                            ' These range checks include BisZeile, unlike inListe, which excludes
                            ' it.
                            If Zeile >= S.VonZeile And Zeile <= S.BisZeile Then
                                Continue For
                            End If

                            '' NUR bis Zeile oder Offen
                        Case ClassStruktur.eStrukturEintragTyp.Define,
                        ClassStruktur.eStrukturEintragTyp.Dim,
                        eStrukturEintragTyp.Label, eStrukturEintragTyp.const

                            If S.VonZeile >= 0 Then
                                If Zeile < S.VonZeile Or Zeile > S.BisZeile Then Continue For
                            End If
                    End Select

                Else
                    ' ZEILE 1 ENGLOBAL

                    Select Case S.EintragTyp

                        Case ClassStruktur.eStrukturEintragTyp.Define,
                        ClassStruktur.eStrukturEintragTyp.Dim,
                        eStrukturEintragTyp.Label, eStrukturEintragTyp.const

                            If S.VonZeile >= 0 Then

                                Continue For
                            End If

                    End Select

                End If

                Dim li As AdwinParser.AdwinListMember
                li = members.AddListMember()
                li.Name = S.Name

                ' The description is the full tooltip text, and the image index encodes the kind:
                ' routines 1, Dims 0, Defines and Consts 2, Includes 4, Labels 10.
                li.Description = S.AsTooltipString(P, Me, "").AsToolTipString
                Select Case S.EintragTyp
                    Case eStrukturEintragTyp.Function
                        li.ImageIndex = 1
                    Case eStrukturEintragTyp.Sub
                        li.ImageIndex = 1
                    Case eStrukturEintragTyp.Dim
                        li.ImageIndex = 0
                    Case eStrukturEintragTyp.Define
                        li.ImageIndex = 2
                    Case eStrukturEintragTyp.const
                        li.ImageIndex = 2
                    Case eStrukturEintragTyp.include
                        li.ImageIndex = 4
                    Case eStrukturEintragTyp.Label
                        li.ImageIndex = 10
                End Select
                li.DisplayText = li.Name

            Next


        End While

        ' Counts every member in the collection, including any added before this call. The result
        ' is 0 only when exactly one member is present, otherwise -1.
        If members.Count > 1 Then Return -1
        If members.Count = 0 Then Return -1

        Return 0
    End Function

    ''' <summary>
    ''' Offers only snippets whose header Author starts with the character '1' and whose title
    ''' starts with Text, ignoring case. The snippet code becomes the inserted name, and the title
    ''' is the displayed text.
    ''' </summary>
    Private Shared Sub CodeScippedEintragen(ByVal CS As QWhale.Syntax.CodeCompletion.CodeSnippet, ByVal members As AdwinParser.ADwinListMembers, ByVal Text As String, ByVal P As AdwinParser)

        If CS.Header.Author Is Nothing Then Return
        If CS.Header.Author.Length < 1 Then Exit Sub
        If CS.Header.Author(0) <> "1"c Then Exit Sub

        ' Check erstes Zeichen
        Text = Text.ToLower
        If Text.Trim.Length > 0 Then
            If Not CS.Header.Title.ToLower.StartsWith(Text.ToLower) Then Exit Sub
        End If


        Dim li As AdwinParser.AdwinListMember

        li = members.AddListMember
        li.Name = CS.Code.Code
        ' Bare line feeds in the code are widened to full line breaks before the code is shown as
        ' the tooltip.
        li.Description = (New ADwinToolTipInfo(CS.Code.Code.Replace(vbLf, vbNewLine).Trim, ADwinToolTipInfo.eTyp.Parser, P)).AsToolTipString
        li.ImageIndex = 5
        li.DisplayText = CS.Header.Title
    End Sub

    ''' <summary>
    ''' Walks nested snippet groups depth-first, adding every snippet found at any depth.
    ''' </summary>
    Private Shared Sub erzeugeCodeSnippetsRecursiv(ByVal CSM As QWhale.Syntax.CodeCompletion.CodeSnippetMember, ByVal members As AdwinParser.ADwinListMembers, ByVal Text As String, ByVal P As AdwinParser)

        '' CodeSnippets members einlesen
        For Each I In CSM.SnippetsAndMembers
            If TypeOf I Is QWhale.Syntax.CodeCompletion.CodeSnippetMember Then
                erzeugeCodeSnippetsRecursiv(DirectCast(I, QWhale.Syntax.CodeCompletion.CodeSnippetMember), members, Text, P)
            ElseIf TypeOf I Is QWhale.Syntax.CodeCompletion.CodeSnippet Then
                CodeScippedEintragen(DirectCast(I, QWhale.Syntax.CodeCompletion.CodeSnippet), members, Text, P)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Entry point for snippets: top-level groups are walked recursively, and top-level snippets
    ''' are added directly with the same filters.
    ''' </summary>
    Public Shared Function erzeugeCodeSnippets(ByVal P As AdwinParser, ByVal members As AdwinParser.ADwinListMembers, ByVal Text As String) As Integer

        For Each I In P.CodeSnippets
            If TypeOf I Is QWhale.Syntax.CodeCompletion.CodeSnippetMember Then
                erzeugeCodeSnippetsRecursiv(DirectCast(I, QWhale.Syntax.CodeCompletion.CodeSnippetMember), members, Text, P)
            ElseIf TypeOf I Is QWhale.Syntax.CodeCompletion.CodeSnippet Then
                CodeScippedEintragen(DirectCast(I, QWhale.Syntax.CodeCompletion.CodeSnippet), members, Text, P)
            End If
        Next
    End Function

    ''' <summary>
    ''' Adds every reserved word that starts with Text (all when Text is blank) with a fixed
    ''' "Reserved Keyword" description and image 6.
    ''' </summary>
    Public Shared Sub erzeugeReservierte_worte(ByVal members As AdwinParser.ADwinListMembers, ByVal Text As String)


        For Each Z In SyntaxTabellen.ReservierteWorte.Autovervollstaendigungstexte

            ' Check erstes Zeichen
            If Text.Trim.Length > 0 Then

                If Not Z.ToLower.StartsWith(Text.ToLower) Then Continue For
            End If


            Dim li As AdwinParser.AdwinListMember

            li = members.AddListMember
            li.Name = Z
            li.Description = New ADwinToolTipInfo("Reserved Keyword", ADwinToolTipInfo.eTyp.Text, Nothing).AsToolTipString
            li.ImageIndex = 6
            li.DisplayText = Z
        Next

    End Sub



    ''' <summary>
    ''' Returns all Sub and Function entries for Name, case-insensitively, or Nothing if there are
    ''' none. Here hidden entries pass only when the shared AdwinParser.BinAdwinSuper is set.
    ''' Processor and Local flags are not checked.
    ''' </summary>
    Public Function SucheFunktionSub(ByVal Name As String) As List(Of ClassStrukturEintrag)

        Dim L As New List(Of ClassStrukturEintrag)
        Dim Liste As List(Of ClassStrukturEintrag) = HT.Item(Name.ToLower)

        If Liste Is Nothing Then Return Nothing

        Dim E As ClassStrukturEintrag
        For Each E In Liste
            If E.Hide And Not AdwinParser.BinAdwinSuper Then Continue For


            If E.EintragTyp = eStrukturEintragTyp.Function Or
                E.EintragTyp = eStrukturEintragTyp.Sub Then
                L.Add(E)
            End If

        Next

        If L.Count > 0 Then Return L
        Return Nothing

    End Function

    ''' <summary>
    ''' Fills the parameter-info popup with one item per visible overload of Text. A routine whose
    ''' inclusive line range contains Zeile is skipped. Each item carries the routine's declaration
    ''' head, its return type qualifier and one member per parameter, with the caller's current
    ''' parameter index.
    ''' </summary>
    Public Sub FillParameterInfo(ByVal members As AdwinParser.ADwinParameterInfo,
                                     ByVal Text As String, ByVal Parameterindex As Integer, ByVal Zeile As Integer, ByVal Parser As AdwinParser)

        ' Nur global hier
        Dim lowerText As String
        ' The name is passed through unchanged; SucheFunktionSub lowercases it for the lookup.
        lowerText = Text

        '' enthält wort
        Dim Liste As List(Of ClassStrukturEintrag) = SucheFunktionSub(lowerText)
        If Liste Is Nothing Then Exit Sub

        For Each S As ClassStrukturEintrag In Liste


            ' nicht anzeigen
            If S.Hide And Not AdwinParser.BinAdwinSuper Then Continue For


            If Not S.isFuerDiesenProzessor Then Continue For


            If Zeile <> -1 Then

                ' Check auf Subsichtbarkeit
                Select Case S.EintragTyp

                    Case ClassStruktur.eStrukturEintragTyp.Function,
                    ClassStruktur.eStrukturEintragTyp.Sub

                        If Zeile >= S.VonZeile And Zeile <= S.BisZeile Then
                            Continue For
                        End If

                End Select

            End If

            If S.EintragTyp = eStrukturEintragTyp.Function Or
                S.EintragTyp = eStrukturEintragTyp.Sub Then

                Dim li As AdwinParser.AdwinListMember
                li = members.AddListMember
                li.DisplayText = ""
                li.CustomData = S.AsSubFunctionName
                li.Qualifier = If(S.EintragTyp = ClassStruktur.eStrukturEintragTyp.Function, "As " + S.RueckgabeTyp, "")
                If S.Parameter IsNot Nothing Then

                    Dim p As New QWhale.Syntax.CodeCompletion.ParameterMembers

                    Dim Index As Integer = 0

                    For Each P1 As ClassStrukturEintrag In S.Parameter

                        Dim li22 As QWhale.Syntax.CodeCompletion.IParameterMember
                        li22 = p.AddParameterMember
                        li22.Text = P1.AsFileString
                        li22.Name = P1.Name + If(P1.Array, "[]", "")
                        li22.Description = ""

                        ' Index is incremented before the lookup, so InfoTexte.Parameter is asked
                        ' for 1-based positions: the first parameter uses Parameter(1).
                        Index += 1

                        If S.InfoTexte IsNot Nothing Then
                            Dim pInfo As String = S.InfoTexte.Parameter(Index)
                            If pInfo <> "" Then
                                li22.Description = pInfo
                            End If
                        End If
                    Next
                    li.Parameters = p
                End If

                li.CurrentParamIndex = Parameterindex

            End If


        Next


    End Sub


    ''' <summary>
    ''' An empty return type registers a Sub; anything else registers a Function with that return
    ''' type. The description becomes the entry's InfoTexte.
    ''' </summary>
    Friend Sub SubFunktion_eintragen(ByVal Name As String, ByVal Rückgabewert As String, ByVal Beschreibung As String, Optional ByVal ZeilenNr As Integer = 0)

        Dim E As ClassStrukturEintrag

        If Rückgabewert = "" Then
            E = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Sub, ZeilenNr)
        Else
            E = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Function, ZeilenNr)
            E.RueckgabeTyp = Rückgabewert
        End If

        E.InfoTexte = New ClassInfoTexte(Beschreibung)

        Eintragen(E)

    End Sub

    ''' <summary>
    ''' Same as the overload above, but also attaches the given parameter entries in array order;
    ''' Parameter must not be Nothing.
    ''' </summary>
    Friend Sub SubFunktion_eintragen(ByVal Name As String, ByVal Parameter() As ClassStrukturEintrag, ByVal Rückgabewert As String, ByVal Beschreibung As String, Optional ByVal ZeilenNr As Integer = 0)

        Dim E As ClassStrukturEintrag

        If Rückgabewert = "" Then
            E = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Sub, ZeilenNr)
        Else
            E = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Function, ZeilenNr)
            E.RueckgabeTyp = Rückgabewert
        End If

        E.InfoTexte = New ClassInfoTexte(Beschreibung)

        For Each P As ClassStrukturEintrag In Parameter

            E.Parameter_eintragen(P)

        Next

        Eintragen(E)

    End Sub

    ''' <summary>
    ''' Builds parameter entries from plain names. An empty array registers nothing, and a single
    ''' empty name registers the routine without parameters. Example: {"a", "b"} creates two
    ''' parameter Dims with empty type strings, so AsFileString shows just "a" and "b".
    ''' </summary>
    Friend Sub SubFunktion_eintragen(ByVal Name As String, ByVal Parameter() As String, ByVal Rückgabewert As String, ByVal Beschreibung As String, Optional ByVal ZeilenNr As Integer = 0)

        Dim C As Integer = Parameter.GetLength(0)

        If C <= 0 Then Exit Sub

        If C = 1 Then

            If Parameter(0) = "" Then
                SubFunktion_eintragen(Name, Rückgabewert, Beschreibung, ZeilenNr)
                Exit Sub

            End If


        End If

        Dim Arr(C - 1) As ClassStrukturEintrag
        Dim index As Integer = 0

        For Each P As String In Parameter

            Arr(index) = New ClassStrukturEintrag(P, eStrukturEintragTyp.[Dim], ZeilenNr)

            Arr(index).Typ = ""
            Arr(index).Typ2 = ""
            Arr(index).At = ""
            Arr(index).Array = False
            Arr(index).isParameter = True
            index += 1
        Next

        SubFunktion_eintragen(Name, Arr, Rückgabewert, Beschreibung, ZeilenNr)

    End Sub

    ''' <summary>
    ''' Registers a global Dim: the line number is -1 and no range is set, so it is visible
    ''' everywhere.
    ''' </summary>
    Friend Sub Dim_eintragen(ByVal Name As String, ByVal Typ As String)

        Dim E As New ClassStrukturEintrag(Name, eStrukturEintragTyp.[Dim], -1)

        E.Typ = Typ

        Eintragen(E)

    End Sub

    ''' <summary>
    ''' The key is "#include " plus the file name in lowercase. Such entries appear in completion
    ''' with image 4, but render as empty text in AsFileString and AsInsertString.
    ''' </summary>
    Friend Sub Include_eintragen(ByVal Datei As String)


        Dim E As New ClassStrukturEintrag("#Include " + Datei, eStrukturEintragTyp.include, -1, False)

        Eintragen(E)


    End Sub

    ''' <summary>
    ''' Writes the visible Lib entries for this processor so each declaration lands on its own line
    ''' number VonZeile, with its info text placed in the lines before it. The first pass finds the
    ''' highest VonZeile to size the line array, and the second fills it; unused lines are written
    ''' empty. Entries need VonZeile at or above their info line count. Any exception makes it
    ''' return False.
    ''' </summary>
    Public Function SchreibeLIB_Info(ByVal SR As IO.StreamWriter) As Boolean

        Dim er As Boolean = False

        Try

            If Me.isSystemInclude Then SR.WriteLine(SystemIncludeText)

            Dim ZeilenHI As Integer = 0

            Dim e As IDictionaryEnumerator = Me.HT.GetEnumerator

            While e.MoveNext

                Dim DE As DictionaryEntry = e.Current
                Dim name As String = DE.Key
                Dim l As List(Of ClassStrukturEintrag) = DE.Value

                For Each S As ClassStrukturEintrag In l
                    If S.Hide Then Continue For

                    If Not S.isLIB Then Continue For

                    If Not S.isFuerDiesenProzessor Then Continue For
                    If S.VonZeile > ZeilenHI Then ZeilenHI = S.VonZeile
                Next

            End While

            Dim Arr(ZeilenHI) As String

            Dim e2 As IDictionaryEnumerator = Me.HT.GetEnumerator

            While e2.MoveNext

                Dim DE As DictionaryEntry = e2.Current
                Dim name As String = DE.Key
                Dim l As List(Of ClassStrukturEintrag) = DE.Value

                For Each S As ClassStrukturEintrag In l
                    If S.Hide Then Continue For

                    If Not S.isLIB Then Continue For

                    If Not S.isFuerDiesenProzessor Then Continue For


                    If S.InfoTexte IsNot Nothing Then
                        S.InfoTexte.in_Zeilen_eintragen(Arr, S.VonZeile - S.InfoTexte.AnzahlZeilen)
                    End If
                    ' An entry on the same line as an earlier one overwrites it, and Hashtable
                    ' order is not defined. Local entries get a trailing "'<LOCAL>" marker.
                    Arr(S.VonZeile) = If(S.Local = True, S.AsFileString + " '<LOCAL> ", S.AsFileString)
                Next

            End While

            For Each Z In Arr
                SR.WriteLine(If(Z Is Nothing, "", Z))
            Next


            Return True

        Catch ex As Exception
            er = Nothing
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Adds one row per visible, non-parameter entry. Dims, Defines, Consts and Labels appear only
    ''' when global (VonZeile &lt; 0), and Includes never appear. Tag codes: Function 0 (4 for Lib),
    ''' Sub 1 (5 for Lib), Dim 2, Define/Const 3, Label 6. Columns hold the name (Tag = insert
    ''' text), the declaration, the line number and a one-line description. Exceptions are
    ''' swallowed, leaving any rows already added.
    ''' </summary>
    Public Sub InListViewEintragen(ByVal LV As ListView, ByVal AlleZeilennummern As Boolean)

        Try

            Dim e As IDictionaryEnumerator = Me.HT.GetEnumerator


            While e.MoveNext

                Dim DE As DictionaryEntry = e.Current
                Dim name As String = DE.Key
                Dim l As List(Of ClassStrukturEintrag) = DE.Value

                For Each S As ClassStrukturEintrag In l

                    ' nicht anzeigen
                    If S.Hide Then Continue For

                    If Not S.isFuerDiesenProzessor Then Continue For

                    If S.isParameter = True Then Continue For


                    Dim litem As System.Windows.Forms.ListViewItem = Nothing
                    Select Case S.EintragTyp
                        Case eStrukturEintragTyp.Function
                            litem = LV.Items.Add("", 1)

                            litem.Tag = If(S.isLIB = True, 4, 0)

                        Case eStrukturEintragTyp.Sub
                            litem = LV.Items.Add("", 1)
                            litem.Tag = If(S.isLIB = True, 5, 1)
                        Case eStrukturEintragTyp.Dim

                            If S.VonZeile >= 0 Then Continue For
                            litem = LV.Items.Add("", 0)
                            litem.Tag = 2
                        Case eStrukturEintragTyp.Define, eStrukturEintragTyp.const

                            If S.VonZeile >= 0 Then Continue For
                            litem = LV.Items.Add("", 2)
                            litem.Tag = 3
                        Case eStrukturEintragTyp.Label

                            If S.VonZeile >= 0 Then Continue For
                            litem = LV.Items.Add("", 5)
                            litem.Tag = 6
                        Case Else
                            Continue For
                    End Select

                    Dim si As ListViewItem.ListViewSubItem = litem.SubItems.Add(S.Name)

                    si.Tag = S.AsInsertString

                    litem.SubItems.Add(S.AsFileString)

                    Dim zeigeNummern As Boolean = True

                    If S.ZeilenNr > 0 Then
                        ' Comparisons bind tighter than Or, so a positive line number is shown
                        ' when all numbers are requested or the file is not a system include.
                        zeigeNummern = AlleZeilennummern = True Or Me.isSystemInclude = False
                    Else
                        zeigeNummern = False
                    End If

                    litem.SubItems.Add(If(zeigeNummern = True, S.ZeilenNr.ToString, ""))
                    litem.SubItems.Add(If(S.InfoTexte IsNot Nothing, S.InfoTexte.Beschreibung_einzeilig, ""))

                    litem.ToolTipText = S.AsFileString
                    ' The first cell's Tag holds the full file path built from Pfad and Filename.
                    litem.SubItems(0).Tag = IO.Path.Combine(Me.Pfad, Me.Filename)

                Next

            End While

        Catch ex As Exception

        End Try

    End Sub


End Class

End Namespace
