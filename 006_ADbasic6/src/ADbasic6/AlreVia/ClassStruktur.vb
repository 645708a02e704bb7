' Keeps a symbol table of one parsed source file (functions, subs, variables, defines, consts,
' labels and includes) and turns it into editor help. Eintragen stores entries in HT under their
' lower-cased name, and each key holds a list, so same-named symbols from different scopes sit
' side by side. The lookups and the builders for completion lists, parameter info and the list
' view filter that table the same way. They skip hidden entries, entries not meant for the current
' processor, and entries whose VonZeile..BisZeile range does not match the queried line. Each
' entry renders itself as a declaration line, a tooltip or insertion text, and SchreibeLIB_Info
' writes library entries back out as a line-positioned info file. SharedFuerDiesenProzessor must
' be set before entries are created, because each constructor copies it.
Imports QWhale.Syntax.CodeCompletion
Imports QWhale.Syntax

Namespace ADbasic6.AlreVia
Public Class ClassStruktur
    ''' <summary>
    ''' Maps a lower-cased symbol name to a List(Of ClassStrukturEintrag). Every reader casts the
    ''' value to that list type, so anything else stored here makes those casts fail.
    ''' </summary>
    Public HT As New Hashtable
    ''' <summary>
    ''' When set, inListe and sucheEintraege also return entries marked Hide, SchreibeLIB_Info
    ''' writes SystemIncludeText first, and the list view shows line numbers only if
    ''' AlleZeilennummern is asked for.
    ''' </summary>
    Public isSystemInclude As Boolean
    Public SystemIncludeText As String = ""
    Private _Filename As String = ""
    Private _Pfad As String = ""
    Public istLibInfo As Boolean = False
    Public Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal value As String)
            ' The test is case-insensitive and looks only at the first occurrence of INFO.
            ' "MathINFO" (length 8, pos 4) becomes "Math" with istLibInfo True. "INFO.LIB" has pos
            ' 0, which is not 4, so it is stored unchanged.
            Dim pos As Integer = value.ToUpper.IndexOf("INFO")
            If pos >= 0 AndAlso pos = value.Length - 4 Then
                _Filename = value.Substring(0, value.Length - 4)
                istLibInfo = True
            Else
                _Filename = value
                istLibInfo = False
            End If
        End Set
    End Property
    Public Property Pfad() As String
        Get
            Return _Pfad
        End Get
        Set(ByVal value As String)
            _Pfad = value
        End Set
    End Property
    ''' <summary>
    ''' Empties only the symbol table; Filename, Pfad and the include flags keep their values.
    ''' </summary>
    Public Sub Clear()
        HT.Clear()
    End Sub
    ''' <summary>
    ''' Kind of a table entry; the kind selects the rendering in every As...String method and the
    ''' scope rules in the lookups.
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
    ''' One symbol: a routine with its parameter list, a variable or parameter, a define, const,
    ''' label or include.
    ''' </summary>
    Public Class ClassStrukturEintrag
        ''' <summary>
        ''' Copied into isFuerDiesenProzessor by the constructor, so it has to be set before the
        ''' entries of a file are built; changing it later does not touch existing entries.
        ''' </summary>
        Public Shared SharedFuerDiesenProzessor As Boolean
        Public EintragTyp As eStrukturEintragTyp
        ''' <summary>
        ''' Stays Nothing for routines without parameters, and every renderer checks for Nothing
        ''' before looping.
        ''' </summary>
        Public Parameter As List(Of ClassStrukturEintrag) = Nothing
        Public RueckgabeTyp As String
        Public Name, Wert As String
        ''' <summary>
        ''' -1 means the entry has no line range. Most lookups then treat it as visible on every
        ''' line, while erzeugeListe called with Zeile -1 keeps only such entries.
        ''' </summary>
        Public VonZeile As Integer = -1, BisZeile As Integer = -1
        Public Groesse As String = ""
        Public Typ, Typ2, At As String
        Public Array As Boolean = False
        Public Hide As Boolean = False
        Public Local As Boolean = False
        Public ZeilenNr As Integer = 0
        ''' <summary>
        ''' Prefix "Lib_" set by the constructor for library entries; it leads the declaration text,
        ''' e.g. "Lib_Sub Init(...)".
        ''' </summary>
        Public LibText As String = ""
        Public isLIB As Boolean = False
        Public isParameter As Boolean = False
        Public isFuerDiesenProzessor As Boolean
        Public InfoTexte As ClassInfoTexte = Nothing
        ''' <summary>
        ''' Only the isLIB flag and the shared processor flag are set here; types, ranges and scope
        ''' flags are filled in afterwards by the caller.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal eTyp As eStrukturEintragTyp, ByVal ZeilenNr As Integer, Optional ByVal isLIB As Boolean = False)
            EintragTyp = eTyp
            Me.Name = Name
            Me.ZeilenNr = ZeilenNr
            If isLIB Then
                LibText = "Lib_"
            End If
            Me.isLIB = isLIB
            isFuerDiesenProzessor = SharedFuerDiesenProzessor
        End Sub
        Public Sub Parameter_eintragen(ByVal cs As ClassStrukturEintrag)
            ' A Nothing parameter is ignored; the list is created on the first real parameter.
            If cs Is Nothing Then Return
            If Parameter Is Nothing Then Parameter = New List(Of ClassStrukturEintrag)
            Parameter.Add(cs)
        End Sub
        ''' <summary>
        ''' Returns "Function Name" or "Sub Name" (with the Lib_ prefix for library entries) and an
        ''' empty string for every other kind; FillParameterInfo stores it as CustomData.
        ''' </summary>
        Public Function AsSubFunctionName() As String
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function
                    Return LibText & "Function " & Name
                Case eStrukturEintragTyp.Sub
                    Return LibText & "Sub " & Name
                Case Else
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Builds the declaration line as it reads in source, e.g. a function Sum with parameters a
        ''' and b and return type Long gives "Function Sum(a, b) As Long".
        ''' </summary>
        Public Function AsFileString() As String
            Dim S As String = ""
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub
                    S = LibText & If(EintragTyp = eStrukturEintragTyp.Function, "Function ", "Sub ") & Name & "("
                    Dim Zaehler As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each CS As ClassStrukturEintrag In Parameter
                            Zaehler += 1
                            S &= CS.AsFileString
                            ' Zaehler counts the parameters written so far, so ", " goes only
                            ' between them and never after the last one.
                            If Zaehler < Parameter.Count Then S &= ", "
                        Next
                    End If
                    S &= If(EintragTyp = eStrukturEintragTyp.Function, ") As " & RueckgabeTyp, ")")
                Case eStrukturEintragTyp.Dim
                    ' Parameters render without "Dim": an optional Typ2 before the name, "[]" for
                    ' arrays, then " AS " and Typ if set. With Typ2 "X", name "v", array and Typ
                    ' "Long" this gives "X v[] AS Long".
                    If isParameter Then
                        If Array Then
                            If Typ2 <> "" Then
                                S = Typ2 & " " & Name & "[]"
                            Else
                                S = Name & "[]"
                            End If
                        Else
                            If Typ2 <> "" Then
                                S = Typ2 & " " & Name
                            Else
                                S = Name
                            End If
                        End If
                        If Typ <> "" Then S &= " AS " & Typ
                        Return S
                    End If
                    ' Ordinary variables render as "Dim name", with "[]" for arrays, followed by
                    ' the size, "As Typ", an optional second "As Typ2" and an optional "At"
                    ' clause.
                    If Array Then
                        S = "Dim " & Name & "[] "
                    Else
                        S = "Dim " & Name & " "
                    End If
                    If Groesse <> "" Then
                        ' The trailing space is trimmed before the size is appended. Name "buf",
                        ' Groesse "100" and Typ "Long" give "Dim buf[100] As Long".
                        S = S.Trim & "[" & Groesse & "] "
                    End If
                    S &= "As " & Typ
                    If Typ2 <> "" Then
                        S &= " As " & Typ2
                    End If
                    If At <> "" Then
                        S &= " At " & At
                    End If
                Case eStrukturEintragTyp.Define
                    S = "#Define " & Name & " " & Wert
                Case eStrukturEintragTyp.const
                    S = "#Const " & Name & " " & Wert
                Case eStrukturEintragTyp.Label
                    S = "Label " & Name
            End Select
            Return S
        End Function
        ''' <summary>
        ''' Builds a two-part tooltip: a Parser-typed part with the declaration text and an HTML
        ''' part appended with Zeileninfo plus descriptive text. Kinds not handled below, such as
        ''' include, get an empty Leer tooltip.
        ''' </summary>
        Public Function AsTooltipString(ByVal P As AlreviaParser, ByVal str As ClassStruktur, Optional ByVal Zeileninfo As String = "") As AlreViaToolTipInfo
            Dim S As String = ""
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub
                    If EintragTyp = eStrukturEintragTyp.Function Then
                        S = LibText & "Function " & Name
                    Else
                        S = LibText & "Sub " & Name
                    End If
                    S &= "("
                    Dim Zaehler As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each CS As ClassStrukturEintrag In Parameter
                            Zaehler += 1
                            S &= CS.AsFileString
                            If Zaehler < Parameter.Count Then S &= ", "
                        Next
                    End If
                    S &= ")"
                    If EintragTyp = eStrukturEintragTyp.Function Then
                        S &= " As " & RueckgabeTyp
                    End If
                    Dim HKS As New AlreViaToolTipInfo(S, AlreViaToolTipInfo.eTyp.Parser, P)
                    ' S is reused for the HTML part. For routines it holds Zeileninfo followed by
                    ' InfoTexte.Beschreibung on a new line, when that text is not empty.
                    S = Zeileninfo
                    If InfoTexte IsNot Nothing Then
                        Dim s_i As String = InfoTexte.Beschreibung
                        If s_i <> "" Then S &= vbNewLine & s_i
                    End If
                    HKS.Anhaengen(New AlreViaToolTipInfo(S, AlreViaToolTipInfo.eTyp.HTML, P))
                    Return HKS
                Case eStrukturEintragTyp.Dim
                    ' Parameters get the same text as in AsFileString, except that the type
                    ' keyword is written " As ". Their HTML part carries only Zeileninfo, without
                    ' info texts.
                    If isParameter Then
                        If Array Then
                            If Typ2 <> "" Then
                                S = Typ2 & " " & Name & "[]"
                            Else
                                S &= Name & "[]"
                            End If
                        Else
                            If Typ2 <> "" Then
                                S = Typ2 & " " & Name
                            Else
                                S &= Name
                            End If
                        End If
                        If Typ <> "" Then S &= " As " & Typ
                        Dim res As New AlreViaToolTipInfo(S, AlreViaToolTipInfo.eTyp.Parser, P)
                        res.Anhaengen(New AlreViaToolTipInfo(Zeileninfo, AlreViaToolTipInfo.eTyp.HTML, P))
                        Return res
                    End If
                    If Array Then
                        S = "Dim " & Name & "[] "
                    Else
                        S = "Dim " & Name & " "
                    End If
                    If Groesse <> "" Then
                        ' Unlike AsFileString, only trailing spaces are removed before the size;
                        ' the result is the same, since the text starts with "Dim".
                        S = S.TrimEnd & "[" & Groesse & "] "
                    End If
                    S &= "As " & Typ
                    If Typ2 <> "" Then
                        S &= " As " & Typ2
                    End If
                    If At <> "" Then
                        S &= " At " & At
                    End If
                    ' Variables, defines and consts add all lines of their info text (AlleZeilen)
                    ' rather than only the description.
                    If InfoTexte IsNot Nothing Then
                        Dim s2 As String = InfoTexte.AlleZeilen
                        If s2 <> "" Then Zeileninfo &= vbNewLine & s2
                    End If
                    Dim HKS As New AlreViaToolTipInfo(S, AlreViaToolTipInfo.eTyp.Parser, P)
                    HKS.Anhaengen(New AlreViaToolTipInfo(Zeileninfo, AlreViaToolTipInfo.eTyp.HTML, P))
                    Return HKS
                Case eStrukturEintragTyp.Define
                    S = "#Define " & Name & " " & Wert
                    If InfoTexte IsNot Nothing Then
                        Dim s2 As String = InfoTexte.AlleZeilen
                        If s2 <> "" Then Zeileninfo &= vbNewLine & s2
                    End If
                    Dim HKS As New AlreViaToolTipInfo(S, AlreViaToolTipInfo.eTyp.Parser, P)
                    HKS.Anhaengen(New AlreViaToolTipInfo(Zeileninfo, AlreViaToolTipInfo.eTyp.HTML, P))
                    Return HKS
                Case eStrukturEintragTyp.const
                    S = "#Const " & Name & " " & Wert
                    If InfoTexte IsNot Nothing Then
                        Dim s2 As String = InfoTexte.AlleZeilen
                        If s2 <> "" Then Zeileninfo &= vbNewLine & s2
                    End If
                    Dim HKS As New AlreViaToolTipInfo(S, AlreViaToolTipInfo.eTyp.Parser, P)
                    HKS.Anhaengen(New AlreViaToolTipInfo(Zeileninfo, AlreViaToolTipInfo.eTyp.HTML, P))
                    Return HKS
                Case eStrukturEintragTyp.Label
                    S = "Label " & Name
                    Dim HKS As New AlreViaToolTipInfo(S, AlreViaToolTipInfo.eTyp.Parser, P)
                    HKS.Anhaengen(New AlreViaToolTipInfo(Zeileninfo, AlreViaToolTipInfo.eTyp.HTML, P))
                    Return HKS
            End Select
            Return New AlreViaToolTipInfo("", AlreViaToolTipInfo.eTyp.Leer, P)
        End Function
        ''' <summary>
        ''' Builds the text inserted into the editor. Routines get their name plus each parameter's
        ''' own insert string. Parameters are Dim entries ending in a space, so Sum with a and b
        ''' becomes "Sum(a , b )".
        ''' </summary>
        Public Function AsInsertString() As String
            Dim S As String = ""
            Select Case EintragTyp
                Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub
                    S = Name & "("
                    Dim Zaehler As Integer = 0
                    If Parameter IsNot Nothing Then
                        For Each CS As ClassStrukturEintrag In Parameter
                            Zaehler += 1
                            S &= CS.AsInsertString
                            If Zaehler < Parameter.Count Then S &= ", "
                        Next
                    End If
                    S &= ")"
                Case eStrukturEintragTyp.Dim
                    If Array Then
                        S = Name & "[] "
                    Else
                        S = Name & " "
                    End If
                    If Groesse <> "" Then
                        S = S.Trim & "[" & Groesse & "] "
                    End If
                ' Defines, labels and consts insert just their name; includes produce an empty
                ' string.
                Case eStrukturEintragTyp.Define, eStrukturEintragTyp.Label, eStrukturEintragTyp.const
                    S = Name
            End Select
            Return S
        End Function

    End Class
    ''' <summary>
    ''' Plain holder for a display text, an insert text and a description; the constructor only
    ''' copies the three values.
    ''' </summary>
    Public Class CodeS
        Public Anzeigetext, EinfuegeText, Beschreibung As String
        Public Sub New(ByVal Anzeigetext As String, ByVal EinfuegeText As String, ByVal Beschreibung As String)
            Me.Anzeigetext = Anzeigetext
            Me.EinfuegeText = EinfuegeText
            Me.Beschreibung = Beschreibung
        End Sub
    End Class
    ''' <summary>
    ''' Returns True if Name is a visible symbol at line Zeile and writes the kind of the entry it
    ''' examines into StrukturTyp. Entries are checked in list order, and the first one that
    ''' qualifies decides.
    ''' </summary>
    Public Function inListe(ByVal Name As String, ByRef StrukturTyp As eStrukturEintragTyp, ByVal Zeile As Integer, ByVal Local As Boolean) As Boolean
        Dim L As List(Of ClassStrukturEintrag) = CType(HT(Name.ToLower), List(Of ClassStrukturEintrag))
        If L Is Nothing Then Return False
        For Each l_i As ClassStrukturEintrag In L
            ' Hidden entries count only while this table belongs to a system include; Local
            ' entries count only when the caller asks for locals.
            If l_i.Hide And Not isSystemInclude Then Continue For
            If l_i.Local AndAlso Not Local Then Continue For
            If Not l_i.isFuerDiesenProzessor Then Continue For
            ' A function is found on any line and returns before StrukturTyp is written, so the
            ' caller's value stays as it was for functions.
            If l_i.EintragTyp = eStrukturEintragTyp.Function Then Return True
            ' Set before the line check, so on a False result StrukturTyp may still hold the kind
            ' of the last entry that was examined.
            StrukturTyp = l_i.EintragTyp
            If l_i.VonZeile >= 0 Then
                ' Inside its own body a sub is skipped, but its boundary lines count: with
                ' VonZeile 10 and BisZeile 20, Zeile 15 is skipped while Zeile 10 or 20 returns
                ' True.
                If l_i.EintragTyp = eStrukturEintragTyp.Sub AndAlso Name.ToLower = l_i.Name.ToLower Then
                    If (Zeile > l_i.VonZeile) And (Zeile < l_i.BisZeile) Then
                        Continue For
                    End If
                    Return True
                Else
                    If (Zeile >= l_i.VonZeile) And (Zeile < l_i.BisZeile) Then
                        Return True
                    End If
                End If
            Else
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Collects every visible entry named Name for line Zeile, with the same rules as inListe
    ''' except that Local entries are not filtered and functions are added whatever their range.
    ''' Returns Nothing instead of an empty list.
    ''' </summary>
    Public Function sucheEintraege(ByVal Name As String, ByVal Zeile As Integer) As List(Of ClassStrukturEintrag)
        Dim listeVarListe As New List(Of ClassStrukturEintrag)
        Dim L As List(Of ClassStrukturEintrag) = CType(HT(Name.ToLower), List(Of ClassStrukturEintrag))
        If L Is Nothing Then Return Nothing
        For Each l_i As ClassStrukturEintrag In L
            If l_i.Hide And Not isSystemInclude Then Continue For
            If Not l_i.isFuerDiesenProzessor Then Continue For
            If l_i.VonZeile >= 0 Then
                If l_i.EintragTyp = eStrukturEintragTyp.Sub AndAlso Name.ToLower = l_i.Name.ToLower Then
                    If (Zeile > l_i.VonZeile) And (Zeile < l_i.BisZeile) Then
                        Continue For
                    End If
                    listeVarListe.Add(l_i)
                ElseIf l_i.EintragTyp = eStrukturEintragTyp.Function Then
                    listeVarListe.Add(l_i)
                Else
                    If (Zeile >= l_i.VonZeile) And (Zeile < l_i.BisZeile) Then
                        listeVarListe.Add(l_i)
                    End If
                End If
            Else
                listeVarListe.Add(l_i)
            End If
        Next
        If listeVarListe.Count <= 0 Then Return Nothing

        Return listeVarListe
    End Function
    ''' <summary>
    ''' Adds completion entries whose key starts with Text, with name, tooltip and icon. It returns
    ''' 0 only when members holds exactly one entry afterwards, including entries added before this
    ''' call, and -1 otherwise.
    ''' </summary>
    Public Function erzeugeListe(ByVal members As AlreviaParser.AlreViaListMembers,
                                 ByVal Text As String, ByVal Zeile As Integer,
                                 ByVal P As AlreviaParser, ByVal Local As Boolean) As Integer

        Dim res As Integer = 0
        Text = Text.ToLower
        Dim len As Integer = Text.Length
        For Each de As DictionaryEntry In HT
            Dim nam As String = CStr(de.Key)
            ' An empty or whitespace-only Text lists every key; the keys are already lower case,
            ' so the match is case-insensitive.
            If Text.Trim.Length > 0 AndAlso nam.StartsWith(Text.ToLower) = False Then Continue For
            Dim L As List(Of ClassStrukturEintrag) = CType(de.Value, List(Of ClassStrukturEintrag))
            For Each l_i As ClassStrukturEintrag In L
                If l_i.Hide Then Continue For
                If l_i.Local AndAlso Not Local Then Continue For
                If Not l_i.isFuerDiesenProzessor Then Continue For
                ' Zeile -1 means no line context. In that case ranged variables, consts, labels
                ' and defines are left out and only global ones are offered.
                If Zeile <> -1 Then
                    Select Case l_i.EintragTyp
                        Case eStrukturEintragTyp.Sub
                            If Zeile >= l_i.VonZeile And Zeile <= l_i.BisZeile Then Continue For
                        Case eStrukturEintragTyp.Dim,
                             eStrukturEintragTyp.const,
                             eStrukturEintragTyp.Label,
                             eStrukturEintragTyp.Define
                            ' A ranged variable, const, label or define is offered only on lines
                            ' VonZeile through BisZeile, both ends included.
                            If l_i.VonZeile >= 0 AndAlso (Zeile < l_i.VonZeile Or Zeile > l_i.BisZeile) Then Continue For
                    End Select
                Else
                    Select Case l_i.EintragTyp
                        Case eStrukturEintragTyp.Dim,
                             eStrukturEintragTyp.const,
                             eStrukturEintragTyp.Label,
                             eStrukturEintragTyp.Define
                            If l_i.VonZeile >= 0 Then Continue For
                    End Select
                End If
                Dim mem As AlreviaParser.AlreviaListMember = CType(members.AddListMember, AlreviaParser.AlreviaListMember)
                mem.Name = l_i.Name
                mem.Description = l_i.AsTooltipString(P, Me, "").AsToolTipString()
                ' Icon indexes in the completion image list: 0 variable, 1 routine, 2 define or
                ' const, 4 include, 10 label. Snippets use 5 and keywords 6.
                Select Case l_i.EintragTyp
                    Case eStrukturEintragTyp.Function
                        mem.ImageIndex = 1
                    Case eStrukturEintragTyp.Sub
                        mem.ImageIndex = 1
                    Case eStrukturEintragTyp.Dim
                        mem.ImageIndex = 0
                    Case eStrukturEintragTyp.Define
                        mem.ImageIndex = 2
                    Case eStrukturEintragTyp.const
                        mem.ImageIndex = 2
                    Case eStrukturEintragTyp.include
                        mem.ImageIndex = 4
                    Case eStrukturEintragTyp.Label
                        mem.ImageIndex = 10

                End Select
                mem.DisplayText = mem.Name
            Next
        Next
        If members.Count > 1 Then Return -1
        If members.Count = 0 Then Return -1
        Return res
    End Function
    ''' <summary>
    ''' Lists a snippet only if its header author text begins with the character '1' and its title
    ''' starts with Text. The snippet code becomes the inserted name and its title the visible text.
    ''' </summary>
    Private Shared Sub CodeScippedEintragen(ByVal CS As CodeSnippet, ByVal members As AlreviaParser.AlreViaListMembers, ByVal Text As String, ByVal P As AlreviaParser)
        If CS.Header.Author Is Nothing Then Exit Sub
        If CS.Header.Author.Length < 1 Then Exit Sub
        If (CS.Header.Author(0) <> "1"c) Then Exit Sub
        Text = Text.ToLower
        If Text.Trim.Length > 0 AndAlso CS.Header.Title.ToLower.StartsWith(Text.ToLower) = False Then Exit Sub
        Dim mem As AlreviaParser.AlreviaListMember = CType(members.AddListMember, AlreviaParser.AlreviaListMember)
        mem.Name = CS.Code.Code
        ' Bare line feeds in the snippet code become vbNewLine before the code is shown as the
        ' tooltip.
        mem.Description = New AlreViaToolTipInfo(CS.Code.Code.Replace(vbLf, vbNewLine).Trim, AlreViaToolTipInfo.eTyp.Parser, P).AsToolTipString()
        mem.ImageIndex = 5
        mem.DisplayText = CS.Header.Title

    End Sub
    ''' <summary>
    ''' Walks nested snippet groups depth-first and hands each snippet it meets to
    ''' CodeScippedEintragen.
    ''' </summary>
    Private Shared Sub erzeugeCodeSnippetsRecursiv(ByVal CSM As CodeSnippetMember, ByVal members As AlreviaParser.AlreViaListMembers, ByVal Text As String, ByVal P As AlreviaParser)
        For Each o As ICodeCompletionProviderItem In CSM.SnippetsAndMembers
            If TypeOf (o) Is CodeSnippetMember Then
                erzeugeCodeSnippetsRecursiv(CType(o, CodeSnippetMember), members, Text, P)
            ElseIf TypeOf (o) Is CodeSnippet Then
                CodeScippedEintragen(CType(o, CodeSnippet), members, Text, P)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Top-level pass over the parser's snippet collection, recursing into groups. The returned res
    ''' is never assigned, so the result is 0.
    ''' </summary>
    Public Shared Function erzeugeCodeSnippets(ByVal P As AlreviaParser, ByVal members As AlreviaParser.AlreViaListMembers, ByVal Text As String) As Integer
        Dim res As Integer
        For Each o As Object In P.CodeSnippets
            If TypeOf (o) Is CodeSnippetMember Then
                erzeugeCodeSnippetsRecursiv(CType(o, CodeSnippetMember), members, Text, P)
            ElseIf TypeOf (o) Is CodeSnippet Then
                CodeScippedEintragen(CType(o, CodeSnippet), members, Text, P)
            End If
        Next
        Return res
    End Function
    ''' <summary>
    ''' Offers every reserved-word completion text that starts with Text, ignoring case, with a
    ''' fixed "Reserved Keyword" tooltip and icon 6.
    ''' </summary>
    Public Shared Sub erzeugeReservierte_worte(ByVal members As AlreviaParser.AlreViaListMembers, ByVal Text As String)
        For Each E As String In SyntaxTabellen.ReservierteWorte.Autovervollstaendigungstexte
            If Text.Trim.Length > 0 AndAlso E.ToLower.StartsWith(Text.ToLower) = False Then Continue For
            Dim mem As AlreviaParser.AlreviaListMember = CType(members.AddListMember, AlreviaParser.AlreviaListMember)
            mem.Name = E
            mem.Description = New AlreViaToolTipInfo("Reserved Keyword", AlreViaToolTipInfo.eTyp.Text, Nothing).AsToolTipString()
            mem.ImageIndex = 6
            mem.DisplayText = E
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when no visible Function or Sub has this name. Otherwise it returns those
    ''' visible Functions and Subs.
    ''' </summary>
    Public Function SucheFunktionSub(ByVal Name As String) As List(Of ClassStrukturEintrag)
        Dim listeVarListe As New List(Of ClassStrukturEintrag)
        Dim L As List(Of ClassStrukturEintrag) = CType(HT(Name.ToLower), List(Of ClassStrukturEintrag))
        If L Is Nothing Then Return Nothing
        For Each l_i As ClassStrukturEintrag In L
            If l_i.Hide And Not AlreviaParser.BinAlreviaSuper Then Continue For
            If l_i.EintragTyp = eStrukturEintragTyp.Function Or l_i.EintragTyp = eStrukturEintragTyp.Sub Then

                listeVarListe.Add(l_i)
            End If

        Next
        If listeVarListe.Count <= 0 Then Return Nothing
        Return listeVarListe
    End Function
    ''' <summary>
    ''' Fills the parameter-info popup for the routine named Text. Each visible overload becomes one
    ''' member carrying its signature parts, its parameter list and the parameter index to
    ''' highlight.
    ''' </summary>
    Public Sub FillParameterInfo(ByVal members As AlreviaParser.AlreViaParameterInfo,
                                  ByVal Text As String, ByVal Parameterindex As Integer, ByVal Zeile As Integer, Parser As AlreviaParser)
        Dim Name As String = Text
        Dim FSubs As List(Of ClassStrukturEintrag) = SucheFunktionSub(Name)
        If FSubs Is Nothing Then Exit Sub

        For Each Eintrag As ClassStrukturEintrag In FSubs
            ' This filter uses BinAlreviaSuper, as SucheFunktionSub does, rather than
            ' isSystemInclude as the other lookups do.
            If Eintrag.Hide And Not AlreviaParser.BinAlreviaSuper Then Continue For
            If Not Eintrag.isFuerDiesenProzessor Then Continue For
            If Zeile <> -1 Then
                Select Case Eintrag.EintragTyp
                    Case eStrukturEintragTyp.Function, eStrukturEintragTyp.Sub
                        ' Routines whose range contains Zeile are skipped, both ends included. A
                        ' routine without a range (-1..-1) could only match at Zeile -1, which is
                        ' excluded, so it always shows.
                        If Zeile >= Eintrag.VonZeile And Zeile <= Eintrag.BisZeile Then Continue For
                End Select
            End If

            If Eintrag.EintragTyp = eStrukturEintragTyp.Function Or Eintrag.EintragTyp = eStrukturEintragTyp.Sub Then
                Dim mem As AlreviaParser.AlreviaListMember = CType(members.AddListMember, AlreviaParser.AlreviaListMember)
                mem.DisplayText = ""
                ' CustomData holds "Function Name" or "Sub Name", and Qualifier holds "As <type>"
                ' for functions, so the popup can compose the signature around the parameters.
                mem.CustomData = Eintrag.AsSubFunctionName
                mem.Qualifier = If(Eintrag.EintragTyp = eStrukturEintragTyp.Function, "As " & Eintrag.RueckgabeTyp, "")
                If Eintrag.Parameter IsNot Nothing Then
                    Dim Parameters As New QWhale.Syntax.CodeCompletion.ParameterMembers
                    Dim i As Integer = 0
                    For Each Param As ClassStrukturEintrag In Eintrag.Parameter
                        Dim pmem As QWhale.Syntax.CodeCompletion.IParameterMember
                        pmem = Parameters.AddParameterMember
                        pmem.Text = Param.AsFileString
                        pmem.Name = Param.Name & If(Param.Array, "[]", "")
                        pmem.Description = ""
                        ' i is raised before the lookup, so the first parameter reads info text
                        ' Parameter(1), the second Parameter(2), and so on.
                        i += 1
                        If Eintrag.InfoTexte IsNot Nothing Then
                            Dim pt As String = Eintrag.InfoTexte.Parameter(i)
                            If pt <> "" Then
                                pmem.Description = pt
                            End If
                        End If
                    Next
                    mem.Parameters = Parameters
                End If
                mem.CurrentParamIndex = Parameterindex

            End If
        Next
    End Sub

    ''' <summary>
    ''' An empty return type registers a Sub; any other value registers a Function with that return
    ''' type. The description becomes the entry's info text.
    ''' </summary>
    Friend Sub SubFunktion_eintragen(ByVal Name As String, ByVal Rückgabewert As String, ByVal Beschreibung As String, Optional ByVal ZeilenNr As Integer = 0)
        Dim CSE As ClassStrukturEintrag
        If Rückgabewert = "" Then
            CSE = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Sub, ZeilenNr)
        Else
            CSE = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Function, ZeilenNr)
            CSE.RueckgabeTyp = Rückgabewert
        End If

        CSE.InfoTexte = New ClassInfoTexte(Beschreibung)
        Eintragen(CSE)
    End Sub
    Friend Sub SubFunktion_eintragen(ByVal Name As String, ByVal Parameter() As ClassStrukturEintrag, ByVal Rückgabewert As String, ByVal Beschreibung As String, Optional ByVal ZeilenNr As Integer = 0)
        Dim CSE As ClassStrukturEintrag
        If Rückgabewert = "" Then
            CSE = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Sub, ZeilenNr)
        Else
            CSE = New ClassStrukturEintrag(Name, eStrukturEintragTyp.Function, ZeilenNr)
            CSE.RueckgabeTyp = Rückgabewert
        End If
        CSE.InfoTexte = New ClassInfoTexte(Beschreibung)
        For Each cse_i As ClassStrukturEintrag In Parameter
            CSE.Parameter_eintragen(cse_i)
        Next
        Eintragen(CSE)
    End Sub
    ''' <summary>
    ''' Builds untyped, non-array Dim entries flagged isParameter from plain parameter names and
    ''' registers the routine through the array overload. An empty array registers nothing.
    ''' </summary>
    Friend Sub SubFunktion_eintragen(ByVal Name As String, ByVal Parameter() As String, ByVal Rückgabewert As String, ByVal Beschreibung As String, Optional ByVal ZeilenNr As Integer = 0)
        Dim Le As Integer = Parameter.GetLength(0)
        If Le <= 0 Then Exit Sub
        ' A single empty string means a routine without parameters, e.g. {""} registers a routine
        ' with an empty parameter list.
        If Le = 1 AndAlso Parameter(0) = "" Then
            SubFunktion_eintragen(Name, Rückgabewert, Beschreibung, ZeilenNr)
            Exit Sub
        End If
        Dim csa(Le - 1) As ClassStrukturEintrag
        Dim Zaehler As Integer = 0
        For Each P_i As String In Parameter
            csa(Zaehler) = New ClassStrukturEintrag(P_i, eStrukturEintragTyp.Dim, ZeilenNr)
            csa(Zaehler).Typ = "" : csa(Zaehler).Typ2 = ""
            csa(Zaehler).At = "" : csa(Zaehler).Array = False
            csa(Zaehler).isParameter = True
            Zaehler += 1
        Next
        SubFunktion_eintragen(Name, csa, Rückgabewert, Beschreibung, ZeilenNr)
    End Sub
    ''' <summary>
    ''' Line -1 and no range, so the variable counts as global in every lookup.
    ''' </summary>
    Friend Sub Dim_eintragen(ByVal Name As String, ByVal Typ As String)
        Dim cs As New ClassStrukturEintrag(Name, eStrukturEintragTyp.Dim, -1)
        cs.Typ = Typ
        Eintragen(cs)
    End Sub
    Friend Sub Include_eintragen(ByVal Datei As String)
        Dim CS As New ClassStrukturEintrag("#Include " & Datei, eStrukturEintragTyp.include, -1)
        Eintragen(CS)
    End Sub
    ''' <summary>
    ''' Appends under the lower-cased name. A name that exists already gets another entry in its
    ''' list, and nothing is replaced or deduplicated.
    ''' </summary>
    Public Sub Eintragen(ByVal Value As ClassStrukturEintrag)
        Dim L As Object = HT(Value.Name.ToLower)
        If L Is Nothing Then
            Dim L2 As New List(Of ClassStrukturEintrag)
            L2.Add(Value)
            HT.Add(Value.Name.ToLower, L2)
        Else
            CType(L, List(Of ClassStrukturEintrag)).Add(Value)
        End If

    End Sub
    ''' <summary>
    ''' Writes visible library entries for the current processor as a line-positioned file, each
    ''' declaration on the line given by its VonZeile with its info text just above. Any exception,
    ''' including one from the writer, makes it return False.
    ''' </summary>
    Public Function SchreibeLIB_Info(ByVal SR As IO.StreamWriter) As Boolean
        Try
            If isSystemInclude Then
                SR.WriteLine(SystemIncludeText)
            End If
            Dim common As Integer = 0
            Dim anzZeilen As Integer = 0
            For Each de As DictionaryEntry In HT
                Dim nam As String = CStr(de.Key)
                Dim L As List(Of ClassStrukturEintrag) = CType(de.Value, List(Of ClassStrukturEintrag))
                For Each l_i As ClassStrukturEintrag In L
                    If l_i.Hide Then Continue For
                    If Not l_i.isLIB Then Continue For
                    ' First pass: the highest VonZeile among the entries to be written sets the
                    ' number of output lines.
                    If l_i.isFuerDiesenProzessor AndAlso l_i.VonZeile > anzZeilen Then
                        anzZeilen = l_i.VonZeile
                    End If
                Next
            Next
            Dim Zeile(anzZeilen) As String
            For Each de As DictionaryEntry In HT
                Dim nam As String = CStr(de.Key)
                Dim L As List(Of ClassStrukturEintrag) = CType(de.Value, List(Of ClassStrukturEintrag))
                For Each l_i As ClassStrukturEintrag In L
                    If l_i.Hide Then Continue For
                    If Not l_i.isLIB Then Continue For
                    If l_i.isFuerDiesenProzessor Then
                        ' Info text lines are placed so they end directly above the declaration,
                        ' starting AnzahlZeilen lines before VonZeile.
                        If l_i.InfoTexte IsNot Nothing Then l_i.InfoTexte.in_Zeilen_eintragen(Zeile, l_i.VonZeile - l_i.InfoTexte.AnzahlZeilen)
                        ' An entry later in the loop that has the same VonZeile overwrites the
                        ' earlier one. Local entries are marked with a trailing "'<LOCAL>"
                        ' comment.
                        Zeile(l_i.VonZeile) = If(l_i.Local, l_i.AsFileString & " '<LOCAL> ", l_i.AsFileString)
                    End If
                Next
            Next
            ' Slots that received nothing are written as empty lines, so every declaration keeps
            ' its line position.
            For Each S As String In Zeile
                SR.WriteLine(If(S Is Nothing, "", S))
            Next
            Return True
        Catch ex As Exception
            ' Returns False on failure; whatever lines were written before the failure stay in the
            ' stream.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Adds one list-view row per visible routine and per global variable, define, const or label.
    ''' The row holds name, declaration, line number and a one-line description, and its Tag encodes
    ''' the kind for the caller.
    ''' </summary>
    Public Sub InListViewEintragen(ByVal LV As ListView, ByVal AlleZeilennummern As Boolean)
        ' An exception ends the filling early, and rows added before it stay in the list view.
        Try
            For Each de As DictionaryEntry In HT
                Dim nam As String = CStr(de.Key)
                Dim L As List(Of ClassStrukturEintrag) = CType(de.Value, List(Of ClassStrukturEintrag))
                For Each l_i As ClassStrukturEintrag In L
                    If l_i.Hide Then Continue For
                    If Not l_i.isFuerDiesenProzessor Then Continue For
                    If l_i.isParameter Then Continue For
                    Dim S As String = ""
                    Dim LVi As ListViewItem = Nothing
                    Select Case l_i.EintragTyp
                        ' Routines use image 1. The Tag is 0 for a function and 1 for a sub, or 4
                        ' and 5 for library routines.
                        Case eStrukturEintragTyp.Function
                            LVi = LV.Items.Add("", 1)
                            LVi.Tag = If(l_i.isLIB, 4, 0)
                        Case eStrukturEintragTyp.Sub
                            LVi = LV.Items.Add("", 1)
                            LVi.Tag = If(l_i.isLIB, 5, 1)
                        Case eStrukturEintragTyp.Dim
                            ' Ranged (local) variables, defines, consts and labels are left out;
                            ' only global ones are listed.
                            If l_i.VonZeile >= 0 Then Continue For
                            LVi = LV.Items.Add("", 0)
                            LVi.Tag = 2
                        Case eStrukturEintragTyp.Define, eStrukturEintragTyp.const
                            If l_i.VonZeile >= 0 Then Continue For
                            LVi = LV.Items.Add("", 2)
                            LVi.Tag = 3
                        Case eStrukturEintragTyp.Label
                            If l_i.VonZeile >= 0 Then Continue For
                            LVi = LV.Items.Add("", 5)
                            LVi.Tag = 6


                        Case eStrukturEintragTyp.include
                            Continue For
                        Case Else
                            Continue For
                    End Select
                    ' The name subitem carries the insert text in its Tag, so the caller can
                    ' insert the symbol without rebuilding it.
                    Dim Stt As ListViewItem.ListViewSubItem = LVi.SubItems.Add(l_i.Name)
                    Stt.Tag = l_i.AsInsertString

                    LVi.SubItems.Add(l_i.AsFileString)
                    Dim Onlyset As Boolean = True
                    If l_i.ZeilenNr > 0 Then
                        Onlyset = AlleZeilennummern Or Not Me.isSystemInclude
                    Else
                        Onlyset = False
                    End If
                    LVi.SubItems.Add(If(Onlyset, l_i.ZeilenNr.ToString, ""))
                    LVi.SubItems.Add(If(l_i.InfoTexte IsNot Nothing, l_i.InfoTexte.Beschreibung_einzeilig, ""))
                    LVi.ToolTipText = l_i.AsFileString
                    ' The first subitem's Tag holds the source file path made from Pfad and
                    ' Filename.
                    LVi.SubItems(0).Tag = System.IO.Path.Combine(Me.Pfad, Me.Filename)
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
