' Base for case-insensitive word tables. Each table maps a lowercase word to an integer ID in a
' Hashtable, and inTable looks words up. Derived classes fill the table in their constructors
' through Eintragen, Strings_Eintragen or ResWorte_Eintragen. ResWorte_Eintragen keeps only the
' cEintrag records whose processor flags overlap the given set. A prefix on a name can also send
' it into an autocompletion list.
Imports ADwinHelp
Namespace ADbasic6
 Public MustInherit Class classHT

#Region "Klasse cEintrag"
  Public Class cEintrag
    Public Name As String
    Public Prozessor As eProzessorTyp
    Public Token As AdwinParser.ADLexerToken

    ''' <summary>
    ''' By default all eight processor flags are set, so an entry created without this argument
    ''' applies to every processor.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Token As AdwinParser.ADLexerToken, Optional ByVal Prozessor As eProzessorTyp = eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.TiCo Or eProzessorTyp.T121)
      Me.Name = Name
      Me.Prozessor = Prozessor
      Me.Token = Token
    End Sub
   End Class
#End Region

#Region "Hashtable"

  Public Hashtable As New Hashtable
  ''' <summary>
  ''' Stays Nothing until the first name with a "_" or "%" prefix is entered.
  ''' </summary>
  Public Autovervollstaendigungstexte As Generic.List(Of String) = Nothing

#End Region

#Region "Prozessorkompatibilitaet"
  ''' <summary>
  ''' The values are powers of two, so sets are combined with Or and tested with And.
  ''' </summary>
  <Flags()> Public Enum eProzessorTyp
    Transputer_mit_Float = 1
    Transputer_ohne_Float = 2
    T9 = 4
    T10 = 8
    T11 = 16
    T12 = 32
    TiCo = 64
    T121 = 128
  End Enum

  ''' <summary>
  ''' These helpers return fixed sets; for example abT11 gives 16 + 32 + 128 = 176.
  ''' </summary>
  Public Function abT9() As eProzessorTyp
    Return eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121
  End Function
  Public Function AlleOhneT12() As eProzessorTyp
    Return eProzessorTyp.Transputer_mit_Float Or
           eProzessorTyp.Transputer_ohne_Float Or
           eProzessorTyp.T9 Or
           eProzessorTyp.T10 Or
           eProzessorTyp.T11 Or
           eProzessorTyp.TiCo Or eProzessorTyp.T121
  End Function
  Public Function AlleOhneT12undTiCo() As eProzessorTyp
    Return eProzessorTyp.Transputer_mit_Float Or
           eProzessorTyp.Transputer_ohne_Float Or
           eProzessorTyp.T9 Or
           eProzessorTyp.T10 Or
           eProzessorTyp.T11 Or eProzessorTyp.T121
  End Function


  Public Function abT11() As eProzessorTyp
    Return eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121
  End Function
  Public Function alleTransputer() As eProzessorTyp
    Return eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float
  End Function
  Public Function ohneTiCo() As eProzessorTyp
    Return eProzessorTyp.Transputer_mit_Float Or
           eProzessorTyp.Transputer_ohne_Float Or
           eProzessorTyp.T9 Or
           eProzessorTyp.T10 Or
           eProzessorTyp.T11 Or
           eProzessorTyp.T12 Or eProzessorTyp.T121

  End Function
#End Region

  Protected Sub New()
  End Sub

  Public Function inTable(ByVal Value As String, ByRef key As Integer) As Boolean
    Dim o As Object

    ' The lookup is lowercased, so case does not matter; key is left unchanged when the word is
    ' missing.
    o = Hashtable(Value.ToLower)

    If o Is Nothing Then
      Return False
    Else
      key = CInt(o)
      Return True
    End If
  End Function

  Protected Sub Eintragen(ByVal Text As String, ByVal ID As Integer)

    ' A "_" name goes both into the autocompletion list (without the prefix) and into the table. A
    ' "%" name goes only into the list; for example "%#x" adds "#x" and returns.
    If Text.StartsWith("_") Or Text.StartsWith("%") Then
      Dim Text_old As String = Text.Remove(0, 1)
      If Me.Autovervollstaendigungstexte Is Nothing Then
        Me.Autovervollstaendigungstexte = New Generic.List(Of String)
      End If
      Me.Autovervollstaendigungstexte.Add(Text_old)

      If Text.StartsWith("%") Then
        Exit Sub
      End If
      Text = Text_old
    End If

    ' A trailing colon is dropped, so "Label:" is found as "label".
    If Text.EndsWith(":") Then 'kennzeichnung ist zurzeit nicht notwendig
      Text = Text.Substring(0, Text.Length - 1)
    End If

    ' Hashtable.Add throws on an existing key, so each word may be entered only once per table,
    ' counted after lowering and removing the prefix and colon.
    Hashtable.Add(Text.ToLower, ID)
  End Sub

  Public Sub Strings_Eintragen(ByVal Strings() As String, ByVal ID As Integer)
    For Each s As String In Strings
      Eintragen(s, ID)
    Next
  End Sub

  Public Sub ResWorte_Eintragen(ByVal Eintraege() As cEintrag, ByVal Prozessor As eProzessorTyp)
    For Each Eintrag As cEintrag In Eintraege
      If Eintrag.Name.StartsWith("%#") Then
        ' Writes a dot for every "%#" name, whether or not the entry matches the processor.
        Console.Write(".")
      End If
      ' An entry is kept when it shares at least one flag with Prozessor. Example: abT11 (176) And
      ' T10 (8) is 0, so it is skipped; with T12 (32) it is added.
      If (Eintrag.Prozessor And Prozessor) > 0 Then
        Eintragen(Eintrag.Name, Eintrag.Token)
      End If
    Next
  End Sub

 End Class
End Namespace
