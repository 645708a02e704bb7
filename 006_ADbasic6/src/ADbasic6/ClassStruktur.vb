' Holds the symbol table for one source or library file and turns its entries into declaration
' text, tooltips, completion items, parameter hints and list-view rows. Each ClassStrukturEintrag
' describes one Function, Sub, Dim, Define, Const, Label or Include. Eintragen stores entries in
' the Hashtable HT under their lower-cased name, and each key maps to a List of entries, so
' entries sharing a name sit side by side. The lookup, completion and output methods all walk HT
' and apply the same filters first: Hide, Local, isFuerDiesenProzessor and the VonZeile/BisZeile
' range. Because Hashtable enumeration order is not defined, the order of completion items,
' list-view rows and library lines built from separate keys is not defined either.
Imports System.IO
Imports ADbasic6.AdwinParser
Imports QWhale.Syntax.CodeCompletion

Namespace ADbasic6
<Serializable()> _
Public Class ClassStruktur

#Region "Strukturdateninhalt"
    ''' <summary>
    ''' One symbol. A Function or Sub keeps its arguments in Parameter as Dim entries with
    ''' isParameter set. The text builders below recurse into those entries, so a parameter's own
    ''' EintragTyp and flags decide how it is printed.
    ''' </summary>
    Public Class ClassStrukturEintrag
        Public EintragTyp As eStrukturEintragTyp
        ''' <summary>
        ''' Stays Nothing until Parameter_eintragen adds the first argument, so every loop over it
        ''' checks for Nothing first.
        ''' </summary>
        Public Parameter As List(Of ClassStrukturEintrag) = Nothing
        Public RueckgabeTyp As String   'Nur für die Funktion anwendbar
        Public Name As String
        Public Wert As String           'Nur für Define und Konstante
        ''' <summary>
        ''' A value of -1 (the default) marks an entry without a range. The lookups treat it as
        ''' visible on every line. A value of 0 or more limits the entry to lines from VonZeile up
        ''' to BisZeile.
        ''' </summary>
        Public VonZeile As Integer = -1
        Public BisZeile As Integer = -1
        ''' <summary>
        ''' Array size text. When it is not empty, AsFileString and AsInsertString place it in
        ''' brackets after the name.
        ''' </summary>
        Public Groesse As String = ""
        Public Typ As String
        Public Typ2 As String
        Public At As String
        Public Array As Boolean = False
        Public Hide As Boolean = False
        Public Local As Boolean = False
        ''' <summary>
        ''' Shown in the list view only when it is greater than 0, so 0 means no line number is
        ''' displayed.
        ''' </summary>
        Public ZeilenNr As Integer = 0
        ''' <summary>
        ''' Set to "Lib_" by the constructor for library entries and put in front of
        ''' "Function"/"Sub" in the signature text.
        ''' </summary>
        Public LibText As String = ""
        Public isLIB As Boolean = False

        ''' <summary>
        ''' Marks a Dim entry that is an argument of a Function or Sub. AsFileString,
        ''' as_LibDeklaration and AsTooltipString then print argument syntax instead of a Dim
        ''' statement, and InListViewEintragen leaves such entries out.
        ''' </summary>
        Public isParameter As Boolean = False

        ''' <summary>
        ''' Shared across all entries. The constructor copies the current value into
        ''' isFuerDiesenProzessor, so the flag must be set before entries are created. Changing it
        ''' later does not affect entries that already exist.
        ''' </summary>
        Public Shared SharedFuerDiesenProzessor As Boolean
        Public isFuerDiesenProzessor As Boolean

        ''' <summary>
        ''' The flag tests below do a case-insensitive substring search in InfoTexte.C_Zeile(). An
        ''' entry without InfoTexte reports False for every flag.
        ''' </summary>
        Public Function C_isIgnore() As Boolean
            If InfoTexte Is Nothing Then Return False
            Return (InfoTexte.C_Zeile().ToUpper.IndexOf("IGNORE") > -1)
        End Function

        ''' <summary>
        ''' The semicolons are part of the search text, so only a delimited ";LOW;" matches, not LOW
        ''' inside a longer word.
        ''' </summary>
        Public Function C_isLOW() As Boolean
            If InfoTexte Is Nothing Then Return False
            Return (InfoTexte.C_Zeile().ToUpper.IndexOf(";LOW;") > -1)
        End Function

        Public Function C_isInFinish() As Boolean
            If InfoTexte Is Nothing Then Return False
            Return (InfoTexte.C_Zeile().ToUpper.IndexOf("FINISH") > -1)
        End Function

        ''' <summary>
        ''' Both sides are upper-cased first. For example, ";p2:f;" matches a C_Zeile containing
        ''' ";P2:F;". as_LibDeklaration uses this to read per-parameter and return-type markers.
        ''' </summary>
        Public Function C_isAusdruck(ByVal txt As String) As Boolean
            If InfoTexte Is Nothing Then Return False
            Return (InfoTexte.C_Zeile().ToUpper.IndexOf(txt.ToUpper) > -1)
        End Function


        ''' <summary>
        ''' Info Texte
        ''' </summary>
        ''' <remarks></remarks>
        Public InfoTexte As ClassInfoTexte = Nothing

        ''' <summary>
        ''' Konstruktor
        ''' </summary>
        ''' <param name="Name">Funktionsname</param>
        ''' <param name="eTyp">Typ der Struktur</param>
        ''' <param name="ZeilenNr">Muß OHNE SYSTEMHEADER angegeben werden, relativ zur Library!</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Name As String, ByVal eTyp As eStrukturEintragTyp, ByVal ZeilenNr As Integer, Optional ByVal isLIB As Boolean = False)
            ' ZeilenNr must be counted relative to the library without the system header, as the
            ' parameter doc says. The VonZeile and BisZeile range is not set here and stays at -1.
            EintragTyp = eTyp
            Me.Name = Name
            Me.ZeilenNr = ZeilenNr
            If isLIB Then LibText = "Lib_"
            Me.isLIB = isLIB
            ' Snapshot of the shared processor flag at creation time; later filtering reads only
            ' this copy.
            isFuerDiesenProzessor = SharedFuerDiesenProzessor
        End Sub


        ''' <summary>
        ''' Fügt Structur-Einträge in die Liste der Parametereinträge hinzu
        ''' </summary>
        ''' <param name="cs"></param>
        ''' <remarks></remarks>
        Public Sub Parameter_eintragen(ByVal cs As ClassStrukturEintrag)
            ' A Nothing argument is ignored. The list is created lazily on the first real
            ' parameter.
            If cs Is Nothing Then Exit Sub
            If Parameter Is Nothing Then Parameter = New List(Of ClassStrukturEintrag)
            Parameter.Add(cs)
        End Sub

        ''' <summary>
        ''' Returns "Function name" or "Sub name", with "Lib_" in front for library entries. Every
        ''' other entry type gives an empty string. FillParameterInfo stores this text as
        ''' CustomData.
        ''' </summary>
        Public Function AsSubFunctionName() As String
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function
                    Return LibText & "Function " & Name
                Case eStrukturEintragTyp.Sub
                    Return LibText & "Sub " & Name
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Text der für den dateiinternen Gebrauch des Strukturtypes vorgesehen ist
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AsFileString() As String
            ' Builds the declaration line for the file. Example: a Function f with parameters a
            ' and b and RueckgabeTyp "Long" gives "Function f(a, b) As Long". Entry types without
            ' a case here, such as include, return an empty string.
            Dim text As String = ""
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub
                    text = LibText & If(EintragTyp = eStrukturEintragTyp.Function, "Function ", "Sub ") & Name & "("
                    Dim anz As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each p As ClassStrukturEintrag In Parameter
                            anz += 1
                            text += p.AsFileString
                            If anz < Parameter.Count Then text += ", "
                        Next
                    End If
                    text += If(EintragTyp = eStrukturEintragTyp.Function, ") As " + RueckgabeTyp, ")")
                Case eStrukturEintragTyp.Dim
                    ' Argument form, returned early. For example, Name "buf", Array True, Typ2 ""
                    ' and Typ "Long" gives "buf[] AS Long". An empty Typ leaves off the AS part,
                    ' so a parameter built from a bare name prints just that name.
                    If isParameter Then
                        If Array Then
                            If Typ2 <> "" Then
                                text = Typ2 & " " & Name & "[]"
                            Else
                                text = Name & "[]"
                            End If
                        Else
                            If Typ2 <> "" Then
                                text = Typ2 & " " & Name
                            Else
                                text = Name
                            End If
                        End If
                        If Typ <> "" Then
                            text = text & " AS " & Typ
                        End If
                        Return text
                    Else
                        ' Dim statement form. For example, Name "x", Array False, Groesse "10" and
                        ' Typ "Long": "Dim x " is trimmed to "Dim x", then "[10] " and "As Long"
                        ' are added, giving "Dim x[10] As Long". Typ2 and At are added as further
                        ' " As" and " At" clauses only when they are not empty.
                        If Array Then
                            text = "Dim " & Name & "[] "
                        Else
                            text = "Dim " & Name & " "
                        End If
                        If Groesse <> "" Then
                            text = text.Trim & "[" & Groesse & "] "
                        End If
                        text += "As " & Typ
                        If Typ2 <> "" Then
                            text += " As " & Typ2
                        End If
                        If At <> "" Then
                            text += " At " & At
                        End If
                    End If
                ' Define and Const print name and value separated by one space, and Label prints
                ' "Label name".
                Case eStrukturEintragTyp.Define
                    text = "#Define " & Name & " " & Wert
                Case eStrukturEintragTyp.const
                    text = "#Const " & Name & " " & Wert
                Case eStrukturEintragTyp.Label
                    text = "Label " & Name
            End Select
            Return text
        End Function


        ''' <summary>
        ''' Gibt den Text in der Lib-Declaration aus
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function as_LibDeklaration(ByVal o As ClassStrukturEintrag, ByVal PNr As Integer) As String
            ' Builds the wrapper declaration for a library routine. o is the entry whose InfoTexte
            ' markers are read, and PNr is the number of the first parameter. Dtype starts as
            ' "float" and becomes "float32" only when the matching marker is present.
            Dim text As String = "", Dtype As String = "float"
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub
                    ' The routine name gets a trailing underscore, matching the "name_ ="
                    ' assignment that as_LibAufruf builds for the call.
                    text = If(EintragTyp = eStrukturEintragTyp.Function, "Lib_Function ", "Lib_Sub ") & Name & "_("
                    Dim anz As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each p As ClassStrukturEintrag In Parameter
                            anz += 1
                            text += p.as_LibDeklaration(o, PNr)
                            ' PNr is passed ByVal, so the count goes up only inside this loop.
                            ' Each parameter is checked against its own number: with PNr 1, the
                            ' second parameter looks for ";P2:...;".
                            PNr += 1
                            If anz < Parameter.Count Then text += ", "
                        Next
                    End If
                    text += ")"
                    If EintragTyp = eStrukturEintragTyp.Function Then
                        ' The return type defaults to long. ";R:F;" switches it to float, and
                        ' ";R:F32;" is tested afterwards, so it wins when both are present.
                        Dim Rückgabewertname As String = " as long"
                        If o.C_isAusdruck(";R:F;") Then Rückgabewertname = " as float"
                        If o.C_isAusdruck(";R:F32;") Then Rückgabewertname = " as float32"
                        text += Rückgabewertname
                    End If
                Case eStrukturEintragTyp.Dim

                    ' Per-parameter markers: ";Pn:F;" makes the parameter a float, ";Pn:F32;"
                    ' makes it a float32, and ";Pn:BR;" makes a scalar byref. Example: PNr 1, with
                    ' o containing ";P1:F;", and a scalar a gives "byval a as float".
                    Dim istVar As Boolean = o.C_isAusdruck(";P" & PNr.ToString & ":F;")
                    Dim [byRef] As Boolean = o.C_isAusdruck(";P" & PNr.ToString & ":BR;")
                    If o.C_isAusdruck(";P" & PNr.ToString & ":F32;") Then istVar = True : DType = "float32"
                    Dim s As String = Name
                    ' The names CAN_MSG and DATA (in any case) get an underscore appended here and
                    ' again in as_LibAufruf, so the declaration and the call use the same renamed
                    ' identifier.
                    If s.ToUpper = "CAN_MSG" Then s += "_"
                    If s.ToUpper = "DATA" Then s += "_"
                    If isParameter Then
                        ' Arrays are always passed byref, whatever the BR marker says. Only the
                        ' element type changes, from long to float or float32.
                        If Array Then
                            If istVar Then
                                Return "byref " & s & "[] as " & DType
                            Else
                                Return "byref " & s & "[] as long"
                            End If
                        Else
                            ' A scalar named "string" is always declared "byref ... as String".
                            ' This check comes before the float and byref markers are applied.
                            If s.ToUpper = "STRING" Then Return "byref " & s & " as String"
                            If istVar Then
                                Return If([byRef], "byref ", "byval ") & s & " as " & DType
                            Else
                                Return If([byRef], "byref ", "byval ") & s & " as long"
                            End If
                        End If
                    Else
                        Return "" 'kein Parameter, dann wird die ganze Funktion weggelassen
                    End If
                Case eStrukturEintragTyp.Define
                    text = "#Define " & Name & " " & Wert
            End Select
            Return text
        End Function


        ''' <summary>
        ''' Gibt den Text in der Lib-Deklaration aus
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function as_LibAufruf(ByVal o As ClassStrukturEintrag, ByVal PNr As Integer) As String
            Dim text As String = ""
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub
                    ' Builds the call that matches as_LibDeklaration. A Function becomes "f_ =
                    ' f(a, b)" and a Sub becomes "f(a, b)", with each argument supplying only its
                    ' name.
                    text = If(EintragTyp = eStrukturEintragTyp.Function, Name & "_ = ", "") & Name & "("
                    Dim anz As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each p As ClassStrukturEintrag In Parameter
                            anz += 1
                            text += p.as_LibAufruf(o, PNr)
                            PNr += 1
                            If anz < Parameter.Count Then text += ", "
                        Next
                    End If
                    text += ")"
                Case eStrukturEintragTyp.Dim
                    ' Argument names get the same CAN_MSG/DATA renaming as in as_LibDeklaration,
                    ' so the call matches the declared wrapper parameters.
                    Dim s As String = Name
                    If s.ToUpper = "CAN_MSG" Then s += "_"
                    If s.ToUpper = "DATA" Then s += "_"
                    Return s
                Case eStrukturEintragTyp.Define
                    text = "#Define " & Name & " " & Wert
            End Select
            Return text
        End Function

        ''' <summary>
        ''' Tooltip String für die Punktvervollständigung oder Parameterübersicht in ADwin Basic
        ''' </summary>
        ''' <remarks></remarks>
        Public Function AsTooltipString(ByVal P As AdwinParser, ByVal str As ClassStruktur, Optional ByVal Zeileninfo As String = "") As ADwinToolTipInfo
            ' Returns a two-part tooltip: a Parser-typed part holding the signature or
            ' declaration, with an HTML-typed part appended that holds Zeileninfo plus, for most
            ' types, InfoTexte text. Parameters inside the signature use their AsFileString form.
            Dim text As String = ""
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub
                    text = If(EintragTyp = eStrukturEintragTyp.Function, LibText & "Function " & Name, LibText & "Sub " & Name) & "("
                    Dim anz As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each pe As ClassStrukturEintrag In Parameter
                            anz += 1
                            text += pe.AsFileString
                            If anz < Parameter.Count Then text += ", "
                        Next
                    End If
                    text += ")"
                    If EintragTyp = eStrukturEintragTyp.Function Then text += " As " + RueckgabeTyp

                    'begin the ToolTipobject
                    Dim TTO As New ADwinToolTipInfo(text, ADwinToolTipInfo.eTyp.Parser, P)
                    'set the regular zeileninfo
                    text = Zeileninfo
                    ' For routines only the Beschreibung from InfoTexte is appended. Dim, Define
                    ' and Const use AlleZeilen instead.
                    If InfoTexte IsNot Nothing Then
                        Dim s As String = InfoTexte.Beschreibung
                        If s <> "" Then text &= vbNewLine & s
                    End If
                    TTO.Anhaengen(New ADwinToolTipInfo(text, ADwinToolTipInfo.eTyp.HTML, P))
                    Return TTO

                Case eStrukturEintragTyp.Dim
                    ' Parameter entries build the same argument text as AsFileString (with "As"
                    ' instead of "AS"). Their HTML part carries only Zeileninfo and ignores
                    ' InfoTexte.
                    If isParameter Then
                        If Array Then
                            If Typ2 <> "" Then
                                text = Typ2 & " " & Name & "[]"
                            Else
                                text += Name & "[]"
                            End If
                        Else
                            If Typ2 <> "" Then
                                text = Typ2 & " " & Name
                            Else
                                text += Name
                            End If
                        End If
                        If Typ <> "" Then
                            text = text & " As " & Typ
                        End If

                        Dim TTO As New ADwinToolTipInfo(text, ADwinToolTipInfo.eTyp.Parser, P)
                        TTO.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))
                        Return TTO
                    Else

                        If Array Then
                            text = "Dim " & Name & "[] "
                        Else
                            text = "Dim " & Name & " "
                        End If
                        If Groesse <> "" Then
                            text = text.TrimEnd & "[" & Groesse & "] "
                        End If
                        text += "As " & Typ
                        If Typ2 <> "" Then
                            text += " As " & Typ2
                        End If
                        If At <> "" Then
                            text += " At " & At
                        End If
                        ' For declared variables, all InfoTexte lines are added to Zeileninfo
                        ' before the HTML part is created.
                        If InfoTexte IsNot Nothing Then
                            Dim s As String = InfoTexte.AlleZeilen()
                            If s <> "" Then Zeileninfo &= vbNewLine & s
                        End If
                        Dim TTO As New ADwinToolTipInfo(text, ADwinToolTipInfo.eTyp.Parser, P)
                        TTO.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))
                        Return TTO
                    End If



                Case eStrukturEintragTyp.Define
                    text = "#Define " & Name & " " & Wert
                    If InfoTexte IsNot Nothing Then
                        Dim s As String = InfoTexte.AlleZeilen
                        If s <> "" Then Zeileninfo &= vbNewLine & s
                    End If
                    Dim TTO As New ADwinToolTipInfo(text, ADwinToolTipInfo.eTyp.Parser, P)
                    TTO.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))
                    Return TTO
                Case eStrukturEintragTyp.const
                    text = "#Const " & Name & " " & Wert
                    If InfoTexte IsNot Nothing Then
                        Dim s As String = InfoTexte.AlleZeilen
                        If s <> "" Then Zeileninfo &= vbNewLine & s
                    End If
                    Dim TTO As New ADwinToolTipInfo(text, ADwinToolTipInfo.eTyp.Parser, P)
                    TTO.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))
                    Return TTO
                ' Labels get no InfoTexte, only the Zeileninfo passed in.
                Case eStrukturEintragTyp.Label
                    text = "Label " & Name
                    Dim TTO As New ADwinToolTipInfo(text, ADwinToolTipInfo.eTyp.Parser, P)
                    TTO.Anhaengen(New ADwinToolTipInfo(Zeileninfo, ADwinToolTipInfo.eTyp.HTML, P))
                    Return TTO
            End Select
            ' Reached for include entries and any other type not handled above; returns an empty
            ' Leer-typed tooltip.
            Return New ADwinToolTipInfo("", ADwinToolTipInfo.eTyp.Leer, P)

        End Function


        ''' <summary>
        ''' Builds the text inserted into the editor. For routines this is the name followed by the
        ''' argument insert strings in parentheses, for example "f(a, b)". For Define, Label and
        ''' Const it is the bare name. For include it is an empty string.
        ''' </summary>
        Public Function AsInsertString() As String
            Dim text As String = ""
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub
                    text = Name & "("
                    Dim anz As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each p As ClassStrukturEintrag In Parameter
                            anz += 1
                            text += p.AsInsertString
                            If anz < Parameter.Count Then text += ", "
                        Next
                    End If
                    text += ")"
                ' Variables keep a trailing space. For example, Name "x" with Groesse "10" becomes
                ' "x" after the trim and then "x[10] ".
                Case eStrukturEintragTyp.Dim
                    If Array Then
                        text = Name & "[] "
                    Else
                        text = Name & " "
                    End If
                    If Groesse <> "" Then
                        text = text.Trim & "[" & Groesse & "] "
                    End If
                Case eStrukturEintragTyp.Define, eStrukturEintragTyp.Label, eStrukturEintragTyp.const
                    text = Name
            End Select
            Return text
        End Function
    End Class


#End Region


#Region "Strukturdaten"
    ''' <summary>
    ''' Explicit numeric values. erzeugeListe and InListViewEintragen map each value to its own icon
    ''' index.
    ''' </summary>
    Public Enum eStrukturEintragTyp
        [Function] = 0
        [Sub] = 1
        [Define] = 2
        [Dim] = 3
        include = 4
        Label = 5
        [const] = 6 'Constanten
    End Enum

    ''' <summary>
    ''' Hashtable mit den eingetragenen Dingen
    ''' </summary>
    ''' <remarks></remarks>
    Public HT As New Hashtable


    ''' <summary>
    ''' Zeigt an ob der Text in 'SystemInclude' ist, folglich der Anhang des Systemheaders sein muß
    ''' </summary>
    ''' <remarks></remarks>
    Public isSystemInclude As Boolean
    ''' <summary>
    ''' Written as the first line by SchreibeLIB_Info when isSystemInclude is set.
    ''' </summary>
    Public SystemIncludeText As String = ""

    Private _Filename As String = ""
    Public Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal value As String)
            ' A name whose first "INFO" (in any case) sits at the very end is stored without those
            ' four characters and marks the structure as library info. Example: "MyLib.info"
            ' upper-cases to "MYLIB.INFO", where IndexOf gives 6, which equals 10 - 4. The stored
            ' name is "MyLib." and istLibInfo becomes True.
            Dim anz As Integer = value.ToUpper.IndexOf("INFO")
            If anz >= 0 AndAlso anz = value.Length - 4 Then
                _Filename = value.Substring(0, value.Length - 4)
                istLibInfo = True
            Else
                _Filename = value
                istLibInfo = False
            End If

        End Set
    End Property
    Private _Pfad As String = ""
    Public Property Pfad() As String
        Get
            Return _Pfad
        End Get
        Set(ByVal value As String)
            _Pfad = value

        End Set
    End Property

    ''' <summary>
    ''' Set only through the Filename setter.
    ''' </summary>
    Public istLibInfo As Boolean = False


#End Region

#Region "Basisfunktionen"

    ''' <summary>
    ''' Empties the symbol table only. Filename, Pfad and the system-include flags are kept.
    ''' </summary>
    Public Sub Clear()
        HT.Clear()
    End Sub

    ''' <summary>
    ''' Hier wird ein Eintrag eingtragen
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Public Sub Eintragen(ByVal Value As ClassStrukturEintrag)
        ' The key is the lower-cased name, so lookups are case-insensitive. A second entry with
        ' the same name is appended to the existing List rather than replacing it. Passing Nothing
        ' fails on Value.Name.
        Dim stve As Object = HT(Value.Name.ToLower)
        If stve Is Nothing Then
            Dim st As New List(Of ClassStrukturEintrag)
            st.Add(Value)
            HT.Add(Value.Name.ToLower, st)
        Else
            CType(stve, List(Of ClassStrukturEintrag)).Add(Value)
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as one entry with this name is visible at line Zeile, and sets the
    ''' ByRef StrukturTyp to that entry's type. If no entry is visible, it returns False and leaves
    ''' StrukturTyp as the caller passed it.
    ''' </summary>
    Public Function inListe(ByVal Name As String, ByRef StrukturTyp As eStrukturEintragTyp, ByVal Zeile As Integer, ByVal Local As Boolean) As Boolean
        Dim st As List(Of ClassStrukturEintrag) = HT(Name.ToLower)
        If st Is Nothing Then
            Return False
        End If
        For Each stve As ClassStrukturEintrag In st
            ' Hidden entries count only while isSystemInclude is set. Local entries count only
            ' when the caller passes Local = True. Entries not meant for this processor never
            ' count.
            If stve.Hide And Not isSystemInclude Then Continue For
            If stve.Local And (Not Local) Then Continue For 'Nicht mehr im gleichen PRogramm
            If Not stve.isFuerDiesenProzessor Then Continue For
            ' A Function matches right away, without any range check and before StrukturTyp is
            ' assigned, so the caller's StrukturTyp is not changed for Functions.
            If stve.EintragTyp = eStrukturEintragTyp.Function Then Return True

            ' Assigned before the range test. If a later candidate fails, StrukturTyp may still
            ' hold this entry's type when the method returns False.
            StrukturTyp = stve.EintragTyp
            If stve.VonZeile >= 0 Then
                ' A scoped Sub is skipped only strictly inside its own body. On its first and last
                ' lines, and anywhere outside, it matches.
                If stve.EintragTyp = eStrukturEintragTyp.Sub Then
                    If Name.ToLower = stve.Name.ToLower Then
                        If Zeile > stve.VonZeile And Zeile < stve.BisZeile Then
                            'Im Sub selbst diesen eintrag ignorieren
                            Continue For
                        End If
                        Return True
                    End If
                End If
                If Zeile >= stve.VonZeile And Zeile < stve.BisZeile Then
                    Return True
                End If
            Else
                ' An entry without a range (VonZeile < 0) is visible everywhere.
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Like inListe, but collects every visible entry instead of stopping at the first. It does not
    ''' filter by Local. Scoped Functions are added without a range check. A scoped Sub is added
    ''' everywhere except strictly inside its own body.
    ''' </summary>
    Public Function sucheEintraege(ByVal Name As String, ByVal Zeile As Integer) As List(Of ClassStrukturEintrag)
        Dim gefundene As New List(Of ClassStrukturEintrag)
        Dim st As List(Of ClassStrukturEintrag) = HT(Name.ToLower)
        If st Is Nothing Then
            Return Nothing
        End If
        For Each stve As ClassStrukturEintrag In st
            If stve.Hide And Not isSystemInclude Then Continue For
            If Not stve.isFuerDiesenProzessor Then Continue For
            If stve.VonZeile >= 0 Then
                If stve.EintragTyp = eStrukturEintragTyp.Sub Then
                    If Name.ToLower = stve.Name.ToLower Then
                        If Zeile > stve.VonZeile And Zeile < stve.BisZeile Then
                            ' Im Sub selbst diesen eintrag ignorieren
                            Continue For
                        End If
                        gefundene.Add(stve)
                        Continue For
                    End If
                ElseIf stve.EintragTyp = eStrukturEintragTyp.Function Then
                    gefundene.Add(stve)
                    Continue For
                End If
                If Zeile >= stve.VonZeile And Zeile < stve.BisZeile Then
                    gefundene.Add(stve)
                End If
            Else
                gefundene.Add(stve)
            End If
        Next
        ' Returns Nothing rather than an empty list, both for an unknown name and when every entry
        ' was filtered out.
        Return If(gefundene.Count > 0, gefundene, Nothing)
    End Function

#End Region

#Region "Vervollständigung"
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="members"></param>
    ''' <param name="Text"></param>
    ''' <param name="Zeile"></param>
    ''' <param name="P"></param>
    ''' <param name="Local">Gibt an dass das gefundene nur in der eigenene Datei steht und in Autovervollständigung nicht angezeigt sein darf</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function erzeugeListe(ByVal members As AdwinParser.ADwinListMembers, ByVal Text As String, ByVal Zeile As Integer, ByVal P As AdwinParser, ByVal Local As Boolean) As Integer
        ' Fills the completion list with entries whose lower-cased key starts with Text; empty or
        ' blank text matches every key. Hidden entries are always left out here, even inside a
        ' system include.
        Text = Text.ToLower
        Dim anz As Integer = Text.Length

        For Each tnew As Object In HT   ' der Textvergleich mit Substrings ist um ein vielfaches schneller
            Dim CurEntry As DictionaryEntry = tnew
            Dim ListKey As String = CStr(CurEntry.Key)
            If Text.Trim.Length > 0 Then
                If Not ListKey.StartsWith(Text.ToLower) Then Continue For                           'Der String stimmt nicht überein
            End If
            Dim st As List(Of ClassStrukturEintrag) = CurEntry.Value
            For Each stve As ClassStrukturEintrag In st
                If stve.Hide Then Continue For
                If stve.Local AndAlso Not Local Then Continue For 'Nicht mehr im gleichen PRogramm
                If Not stve.isFuerDiesenProzessor Then Continue For
                ' Zeile -1 means there is no cursor line. In that case only unscoped Dim, Const,
                ' Define and Label entries are offered.
                If Zeile <> -1 Then
                    Select Case stve.EintragTyp
                        Case ClassStruktur.eStrukturEintragTyp.Sub
                            If Zeile >= stve.VonZeile And Zeile <= stve.BisZeile Then Continue For
                            'Im Sub selbst diesen eintrag ignorieren
                        Case ClassStruktur.eStrukturEintragTyp.Dim, ClassStruktur.eStrukturEintragTyp.const, ClassStruktur.eStrukturEintragTyp.Define, ClassStruktur.eStrukturEintragTyp.Label
                            If stve.VonZeile >= 0 Then If Zeile < stve.VonZeile Or Zeile > stve.BisZeile Then Continue For
                    End Select
                Else
                    Select Case stve.EintragTyp
                        Case ClassStruktur.eStrukturEintragTyp.Dim, ClassStruktur.eStrukturEintragTyp.const, ClassStruktur.eStrukturEintragTyp.Define, ClassStruktur.eStrukturEintragTyp.Label
                            If stve.VonZeile >= 0 Then Continue For
                    End Select
                End If

                ' Each visible entry becomes one list member. Its description is the flattened
                ' tooltip, and its display text is the entry's original-case name.
                Dim obj As AdwinParser.AdwinListMember = members.AddListMember()
                obj.Name = stve.Name
                obj.Description = stve.AsTooltipString(P, Me, "").AsToolTipString()
                ' Icon indices: 1 for routines, 0 for variables, 2 for defines and constants, 4
                ' for include, 10 for labels.
                Select Case stve.EintragTyp
                    Case ClassStruktur.eStrukturEintragTyp.Function
                        obj.ImageIndex = 1
                    Case ClassStruktur.eStrukturEintragTyp.Sub
                        obj.ImageIndex = 1
                    Case ClassStruktur.eStrukturEintragTyp.Dim
                        obj.ImageIndex = 0
                    Case ClassStruktur.eStrukturEintragTyp.Define
                        obj.ImageIndex = 2
                    Case ClassStruktur.eStrukturEintragTyp.const
                        obj.ImageIndex = 2
                    Case ClassStruktur.eStrukturEintragTyp.include
                        obj.ImageIndex = 4
                    Case ClassStruktur.eStrukturEintragTyp.Label
                        obj.ImageIndex = 10
                End Select

                obj.DisplayText = obj.Name

            Next

        Next

        ' Returns 0 only when exactly one member is in the list, whether added here or already
        ' present. Both zero and several members give -1.
        If members.Count > 1 Then Return -1
        If members.Count = 0 Then Return -1
        Return 0
    End Function

    Private Shared Sub CodeScippedEintragen(ByVal CS As QWhale.Syntax.CodeCompletion.CodeSnippet, ByVal members As AdwinParser.ADwinListMembers, ByVal Text As String, ByVal P As AdwinParser)

        ' A snippet is added only when its Header.Author starts with the character "1". A missing
        ' or empty author skips it as well.
        If CS.Header.Author Is Nothing OrElse CS.Header.Author.Length < 1 OrElse CS.Header.Author(0) <> "1"c Then Exit Sub
        Text = Text.ToLower
        ' The snippet title, not its code, is matched case-insensitively against the typed prefix.
        ' Blank text lets every title through.
        If Text.Trim.Length > 0 Then If Not CS.Header.Title.ToLower.StartsWith(Text.ToLower) Then Exit Sub

        Dim obj As AdwinParser.AdwinListMember = members.AddListMember()
        ' The member name holds the snippet code that gets inserted, and the title is what the
        ' list shows. LF line breaks become CRLF for the tooltip.
        obj.Name = CS.Code.Code
        obj.Description = New ADwinToolTipInfo(CS.Code.Code.Replace(vbLf, vbCrLf).Trim(), ADwinToolTipInfo.eTyp.Parser, P).AsToolTipString()
        obj.ImageIndex = 5
        obj.DisplayText = CS.Header.Title

    End Sub

    Private Shared Sub erzeugeCodeSnippetsRecursiv(ByVal CSM As QWhale.Syntax.CodeCompletion.CodeSnippetMember, ByVal members As AdwinParser.ADwinListMembers, ByVal Text As String, ByVal P As AdwinParser)
        ' Walks nested snippet folders depth-first, so snippets at any depth are offered.
        For Each i As ICodeCompletionProviderItem In CSM.SnippetsAndMembers
            If TypeOf i Is QWhale.Syntax.CodeCompletion.CodeSnippetMember Then
                erzeugeCodeSnippetsRecursiv(CType(i, QWhale.Syntax.CodeCompletion.CodeSnippetMember), members, Text, P)
            ElseIf TypeOf i Is QWhale.Syntax.CodeCompletion.CodeSnippet Then
                CodeScippedEintragen(CType(i, QWhale.Syntax.CodeCompletion.CodeSnippet), members, Text, P)
            End If
        Next
    End Sub

    Public Shared Function erzeugeCodeSnippets(ByVal P As AdwinParser, ByVal members As AdwinParser.ADwinListMembers, ByVal Text As String) As Integer
        ' Same dispatch as the recursive walk, applied to the parser's top-level snippet
        ' collection.
        For Each i As ICodeCompletionProviderItem In P.CodeSnippets
            If TypeOf i Is QWhale.Syntax.CodeCompletion.CodeSnippetMember Then
                erzeugeCodeSnippetsRecursiv(CType(i, QWhale.Syntax.CodeCompletion.CodeSnippetMember), members, Text, P)
            ElseIf TypeOf i Is QWhale.Syntax.CodeCompletion.CodeSnippet Then
                CodeScippedEintragen(CType(i, QWhale.Syntax.CodeCompletion.CodeSnippet), members, Text, P)
            End If
        Next
    End Function

    Public Shared Sub erzeugeReservierte_worte(ByVal members As AdwinParser.ADwinListMembers, ByVal Text As String)
        ' Offers each auto-completion keyword that starts with the typed text (case-insensitive)
        ' under icon 6, with a fixed "Reserved Keyword" description.
        For Each text2 As String In SyntaxTabellen.ReservierteWorte.Autovervollstaendigungstexte
            If Text.Trim.Length > 0 Then If Not text2.ToLower.StartsWith(Text.ToLower) Then Continue For
            Dim obj As AdwinParser.AdwinListMember = members.AddListMember()
            obj.Name = text2
            obj.Description = New ADwinToolTipInfo("Reserved Keyword", ADwinToolTipInfo.eTyp.Text, Nothing).AsToolTipString()
            obj.ImageIndex = 6
            obj.DisplayText = text2
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Gibt alle Funktionen und SubRoutine mit entsprechendem Namen raus (für die Distanzmessung etc)
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SucheFunktionSub(ByVal Name As String) As List(Of ClassStruktur.ClassStrukturEintrag)
        ' Collects the Functions and Subs under this name. Hidden ones are included only when
        ' AdwinParser.BinAdwinSuper is True. It returns Nothing instead of an empty list.
        Dim gefundene As New List(Of ClassStrukturEintrag)
        Dim st As List(Of ClassStrukturEintrag) = HT(Name.ToLower)
        If st Is Nothing Then
            Return Nothing
        End If
        For Each stve As ClassStrukturEintrag In st
            If stve.Hide And AdwinParser.BinAdwinSuper = False Then Continue For
            If stve.EintragTyp = eStrukturEintragTyp.Function Or stve.EintragTyp = eStrukturEintragTyp.Sub Then
                gefundene.Add(stve)
            End If
        Next
        Return If(gefundene.Count > 0, gefundene, Nothing)
    End Function


    ''' <summary>
    ''' Gibt die Funktionsinfos aus
    ''' </summary>
    ''' <param name="members"></param>
    ''' <param name="Text"></param>
    ''' <param name="Parameterindex"></param>
    ''' <param name="Zeile"></param>
    ''' <remarks></remarks>
    Public Sub FillParameterInfo(ByVal members As AdwinParser.ADwinParameterInfo, ByVal Text As String, ByVal Parameterindex As Integer, ByVal Zeile As Integer, ByVal Parser As AdwinParser)

        ' Builds parameter hints for the routine named by Text. Parameterindex becomes the
        ' highlighted argument on every overload that is added.
        Dim fktnm As String = Text

        ' SucheFunktionSub hands back only the visible Functions and Subs of that name; processor
        ' and line range are tested below.
        Dim stl As List(Of ClassStrukturEintrag) = SucheFunktionSub(fktnm)
        If stl IsNot Nothing Then
            For Each st As ClassStrukturEintrag In stl
                If st.Hide And AdwinParser.BinAdwinSuper = False Then Continue For
                If Not st.isFuerDiesenProzessor Then Continue For
                ' When a cursor line is given, a routine is not offered on any line of its own
                ' body, including its first and last lines.
                If Zeile <> -1 Then
                    Select Case st.EintragTyp
                        Case ClassStruktur.eStrukturEintragTyp.Function, ClassStruktur.eStrukturEintragTyp.Sub
                            If Zeile >= st.VonZeile And Zeile <= st.BisZeile Then Continue For
                    End Select
                End If
                If st.EintragTyp = eStrukturEintragTyp.Function Or st.EintragTyp = eStrukturEintragTyp.Sub Then
                    Dim obj As AdwinParser.AdwinListMember = CType(members.AddListMember(), ADwinParser.ADwinListMember)
                    obj.DisplayText = ""
                    ' The signature label goes into CustomData, for example "Lib_Function f". The
                    ' return type goes into Qualifier as "As Long" and is empty for a Sub.
                    obj.CustomData = st.AsSubFunctionName()
                    obj.Qualifier = If(st.EintragTyp = ClassStruktur.eStrukturEintragTyp.Function, "As " + st.RueckgabeTyp, "")
                    If st.Parameter IsNot Nothing Then
                        Dim pms As New QWhale.Syntax.CodeCompletion.ParameterMembers
                        Dim count As Integer = 0
                        For Each p As ClassStruktur.ClassStrukturEintrag In st.Parameter
                            Dim param As QWhale.Syntax.CodeCompletion.IParameterMember = pms.AddParameterMember
                            param.Text = p.AsFileString()
                            ' The argument name gets "[]" appended for arrays, while Text holds
                            ' the full AsFileString form of the argument.
                            param.Name = p.Name + If(p.Array, "[]", "")
                            param.Description = ""

                            count += 1
                            If st.InfoTexte IsNot Nothing Then
                                ' count is incremented before the lookup, so the first argument
                                ' asks InfoTexte.Parameter for 1. An empty result keeps the empty
                                ' description.
                                Dim pInfo As String = st.InfoTexte.Parameter(count)
                                If pInfo <> "" Then param.Description = pInfo
                            End If

                        Next
                        obj.Parameters = pms
                    End If
                    obj.CurrentParamIndex = Parameterindex
                End If

            Next
        End If


    End Sub


#Region "Funktionen für die Library"

    ''' <summary>
    ''' Eintragen einer Funktion
    ''' </summary>
    ''' <param name="Name">Der Name der Subfunktion</param>
    ''' <param name="Rückgabewert">Der Rückgabewert. Nichts angeben für Subfunktion (void)</param>
    ''' <param name="Beschreibung">Die Beschreibung in der Info-Datei</param>
    ''' <param name="ZeilenNr">Die Zeilennummer relativ zur Lib-Datei (ohne Headerzeilen)</param>
    ''' <remarks></remarks>
    Friend Sub SubFunktion_eintragen(ByVal Name As String, ByVal Rückgabewert As String, ByVal Beschreibung As String, Optional ByVal ZeilenNr As Integer = 0)

        ' A routine with no parameters. An empty return value makes it a Sub, and any other value
        ' makes it a Function with that return type. Beschreibung becomes its InfoTexte.
        Dim SE As ClassStrukturEintrag
        If Rückgabewert = "" Then
            SE = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Sub, ZeilenNr, False)
        Else
            SE = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Function, ZeilenNr, False)
            SE.RueckgabeTyp = Rückgabewert
        End If
        SE.InfoTexte = New ClassInfoTexte(Beschreibung)
        Eintragen(SE)
    End Sub

    ''' <summary>
    ''' Eintragen einer Funktion
    ''' </summary>
    ''' <param name="Name">Der Name der Subfunktion</param>
    ''' <param name="Rückgabewert">Der Rückgabewert. Nichtangeben für Subfunktion (void)</param>
    ''' <param name="Beschreibung">Die Beschreibung in der Info-Datei</param>
    ''' <param name="ZeilenNr">Die Zeilennummer relativ zur Lib-Datei (ohne Headerzeilen)</param>
    ''' <remarks></remarks>
    Friend Sub SubFunktion_eintragen(ByVal Name As String, ByVal Parameter() As ClassStrukturEintrag, ByVal Rückgabewert As String, ByVal Beschreibung As String, Optional ByVal ZeilenNr As Integer = 0)
        Dim SE As ClassStrukturEintrag
        If Rückgabewert = "" Then
            SE = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Sub, ZeilenNr, False)
        Else
            SE = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Function, ZeilenNr, False)
            SE.RueckgabeTyp = Rückgabewert
        End If
        SE.InfoTexte = New ClassInfoTexte(Beschreibung)
        ' Each supplied parameter entry is attached in array order, so their order is the argument
        ' order shown in hints and signatures.
        For Each p As ClassStrukturEintrag In Parameter
            SE.Parameter_eintragen(p)
        Next
        Eintragen(SE)
    End Sub

    ''' <summary>
    ''' Eintragen einer Funktion
    ''' </summary>
    ''' <param name="Name">Der Name der Subfunktion</param>
    ''' <param name="Parameter">Die namen der Parameter um die Parameterinfo later checken zu können</param>
    ''' <param name="Rückgabewert">Der Rückgabewert. Nichtangeben für Subfunktion (void)</param>
    ''' <param name="ZeilenNr">Die Zeilennummer relativ zur Lib-Datei (ohne Headerzeilen)</param>
    ''' <remarks></remarks>
    Friend Sub SubFunktion_eintragen(ByVal Name As String, ByVal Parameter() As String, ByVal Rückgabewert As String, ByVal Beschreibung As String, Optional ByVal ZeilenNr As Integer = 0)
        ' An empty array registers nothing at all. An array holding a single empty string
        ' registers a routine without parameters.
        Dim leng As Integer = Parameter.GetLength(0)
        If leng > 0 Then
            If leng = 1 AndAlso Parameter(0) = "" Then
                'keine parameter
                SubFunktion_eintragen(Name, Rückgabewert, Beschreibung, ZeilenNr)
            Else
                Dim paramsl(leng - 1) As ClassStrukturEintrag
                Dim i As Integer = 0
                For Each s As String In Parameter
                    ' Each name becomes an untyped scalar Dim parameter, which AsFileString prints
                    ' as the bare name. Example: {"a", "b"} with return value "Long" for f gives
                    ' "Function f(a, b) As Long".
                    paramsl(i) = New ClassStrukturEintrag(s, eStrukturEintragTyp.Dim, ZeilenNr, False)
                    paramsl(i).Typ = ""
                    paramsl(i).Typ2 = ""
                    paramsl(i).At = ""
                    paramsl(i).Array = False
                    paramsl(i).isParameter = True
                    i += 1
                Next
                SubFunktion_eintragen(Name, paramsl, Rückgabewert, Beschreibung, ZeilenNr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registers a global variable: ZeilenNr is -1 and the VonZeile range keeps its default -1.
    ''' </summary>
    Friend Sub Dim_eintragen(ByVal Name As String, ByVal Typ As String)
        Dim SE As New ClassStrukturEintrag(Name, eStrukturEintragTyp.Dim, -1, False)
        SE.Typ = Typ


        Eintragen(SE)
    End Sub

    Friend Sub Include_eintragen(ByVal Datei As String)
        ' The entry name includes the "#Include " prefix, so it is stored under that lower-cased
        ' key. AsFileString and AsInsertString return empty text for it.
        Dim SE As New ClassStrukturEintrag("#Include " + Datei, eStrukturEintragTyp.include, -1, False)
        Eintragen(SE)
    End Sub

#End Region

#Region "Dateizugriffe"
    Public Function SchreibeLIB_Info(ByVal SR As StreamWriter) As Boolean
        Try
            ' Writes the library info file line by line. First it finds the highest VonZeile among
            ' visible library entries for this processor. Then it places each entry, and its info
            ' lines, into an array at those positions.
            If isSystemInclude Then SR.WriteLine(SystemIncludeText)
            Dim anzZeilen As Integer = 0
            For Each nt As DictionaryEntry In HT
                Dim key As String = CStr(nt.Key), st As List(Of ClassStrukturEintrag) = nt.Value
                For Each stve As ClassStrukturEintrag In st
                    If stve.Hide Then Continue For
                    If Not stve.isLIB Then Continue For
                    If Not stve.isFuerDiesenProzessor Then Continue For
                    ' anzZeilen starts at 0, so the array always has at least one slot, even when
                    ' no entry qualifies.
                    If stve.VonZeile > anzZeilen Then anzZeilen = stve.VonZeile
                Next
            Next

            ' The upper bound is inclusive. With a highest VonZeile of 12, sa has slots 0 to 12,
            ' so the last entry's line is the last one written.
            Dim sa(anzZeilen) As String

            ''' Einträge vorbereiten
            For Each nt As DictionaryEntry In HT
                Dim Key As String = CStr(nt.Key), st As List(Of ClassStrukturEintrag) = nt.Value
                For Each stve2 As ClassStrukturEintrag In st
                    If stve2.Hide Then Continue For
                    If Not stve2.isLIB Then Continue For
                    If Not stve2.isFuerDiesenProzessor Then Continue For
                    If Not stve2.InfoTexte Is Nothing Then
                        ' The info lines start AnzahlZeilen lines above the entry. For VonZeile 12
                        ' with 3 info lines, the start index passed is 9.
                        stve2.InfoTexte.in_Zeilen_eintragen(sa, stve2.VonZeile - stve2.InfoTexte.AnzahlZeilen)
                    End If
                    ' If two entries share a VonZeile, the one enumerated later overwrites the
                    ' other. Local entries get a " '<LOCAL> " marker after their text.
                    sa(stve2.VonZeile) = If(stve2.Local, stve2.AsFileString() + " '<LOCAL> ", stve2.AsFileString())
                Next
            Next

            ' nun schreiben
            For Each z As String In sa
                ' Empty slots are written as blank lines, so each entry ends up on the line given
                ' by its VonZeile.
                SR.WriteLine(If(z Is Nothing, "", z))
            Next
            '--------------------------------------------------------------
            Return True
        Catch ex As Exception
            ' Any exception, including an index outside sa, ends the write and is reported as
            ' False. Lines already sent to SR stay written.
            Return False
        End Try
    End Function
#End Region

#Region "Codesnippets / Autovervollständigung"

    ''' <summary>
    ''' Gibt die Strukur in die GUI-Listsviewbox aus, meistens als Platzhalter für die Library-Suche
    ''' </summary>
    ''' <param name="LV"></param>
    ''' <param name="AlleZeilennummern">gibt an ob alle Zeilennummern sichtbar sein sollen, oder nur die außerhalb des System-Include-Files</param>
    ''' <remarks></remarks>
    Public Sub InListViewEintragen(ByVal LV As ListView, ByVal AlleZeilennummern As Boolean)

        ' Adds one row per visible, non-parameter entry. Columns after the icon hold the name (its
        ' Tag is the insert string), the declaration, the line number and a one-line description.
        ' The first subitem's Tag holds Pfad combined with Filename.
        Try
            For Each nt As DictionaryEntry In HT
                Dim Key As String = CStr(nt.Key), st As List(Of ClassStrukturEintrag) = nt.Value
                For Each stve As ClassStrukturEintrag In st
                    If stve.Hide Then Continue For
                    If Not stve.isFuerDiesenProzessor Then Continue For
                    If stve.isParameter Then Continue For
                    Dim lvi As ListViewItem = Nothing
                    ' Tag codes: Functions 0 (4 for library), Subs 1 (5 for library), Dim 2,
                    ' Define and Const 3, Label 6. Include and any other type produce no row.
                    Select Case stve.EintragTyp
                        Case eStrukturEintragTyp.Function
                            lvi = LV.Items.Add("", 1)
                            lvi.Tag = If(stve.isLIB, 4, 0)
                        Case eStrukturEintragTyp.Sub
                            lvi = LV.Items.Add("", 1)
                            lvi.Tag = If(stve.isLIB, 5, 1)
                        Case eStrukturEintragTyp.Dim
                            ' Scoped variables, defines, constants and labels are left out. Only
                            ' entries without a range are listed.
                            If stve.VonZeile >= 0 Then Continue For
                            lvi = LV.Items.Add("", 0)
                            lvi.Tag = 2
                        Case eStrukturEintragTyp.Define
                            If stve.VonZeile >= 0 Then Continue For
                            lvi = LV.Items.Add("", 2)
                            lvi.Tag = 3
                        Case eStrukturEintragTyp.const
                            If stve.VonZeile >= 0 Then Continue For
                            lvi = LV.Items.Add("", 2)
                            lvi.Tag = 3
                        Case eStrukturEintragTyp.Label
                            If stve.VonZeile >= 0 Then Continue For
                            lvi = LV.Items.Add("", 5)
                            lvi.Tag = 6
                        Case Else
                            Continue For
                    End Select
                    lvi.SubItems.Add(stve.Name).Tag = stve.AsInsertString()
                    lvi.SubItems.Add(stve.AsFileString())

                    Dim isZeilennr As Boolean = True
                    ' The line number is shown only when ZeilenNr > 0 and, in addition, either
                    ' AlleZeilennummern is set or this is not a system include.
                    If stve.ZeilenNr > 0 Then
                        isZeilennr = AlleZeilennummern Or (Not isSystemInclude)
                    Else
                        isZeilennr = False
                    End If
                    lvi.SubItems.Add(If(isZeilennr, stve.ZeilenNr.ToString, ""))
                    lvi.SubItems.Add(If(stve.InfoTexte IsNot Nothing, stve.InfoTexte.Beschreibung_einzeilig(), ""))
                    lvi.ToolTipText = stve.AsFileString
                    lvi.SubItems.Item(0).Tag = Path.Combine(Pfad, Filename)
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Hilfsklassen"
    ''' <summary>
    ''' Serializable holder for a snippet's display text, insert text and description, all set by
    ''' the constructor.
    ''' </summary>
    <Serializable()> _
    Public Class CodeS

        Public Anzeigetext As String
        Public EinfuegeText As String
        Public Beschreibung As String
        ''' <summary>
        ''' Konstruktor
        ''' </summary>
        ''' <param name="Anzeigetext"></param>
        ''' <param name="EinfuegeText"></param>
        ''' <param name="Beschreibung"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Anzeigetext As String, ByVal EinfuegeText As String, ByVal Beschreibung As String)
            Me.Anzeigetext = Anzeigetext
            Me.EinfuegeText = EinfuegeText
            Me.Beschreibung = Beschreibung
        End Sub

    End Class

#End Region

End Class
End Namespace
