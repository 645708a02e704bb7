' Base for the editor's keyword tables. Each subclass fills Hashtable with lower-case names mapped
' to integer IDs, and inTable answers case-insensitive lookups. Eintragen is the one place entries
' go in, and it also collects names written with a leading "_" or "%" into
' Autovervollstaendigungstexte. ResWorte_Eintragen filters cEintrag records by a processor bit
' mask built from the eProzessorTyp flags and the mask helpers.
Namespace ADbasic6
Public MustInherit Class classHT
   Public Class cEintrag
      Public Name As String
      Public Prozessor As classHT.eProzessorTyp
      Public Token As AdwinParser.ADLexerToken
      ''' <summary>
      ''' Without an explicit mask, an entry applies to all eight processor flags, which together
      ''' make 255.
      ''' </summary>
      Public Sub New(ByVal Name As String, ByVal Token As AdwinParser.ADLexerToken, Optional ByVal Prozessor As classHT.eProzessorTyp = classHT.eProzessorTyp.Transputer_mit_Float Or classHT.eProzessorTyp.Transputer_ohne_Float Or classHT.eProzessorTyp.T9 Or classHT.eProzessorTyp.T10 Or classHT.eProzessorTyp.T11 Or classHT.eProzessorTyp.T12 Or classHT.eProzessorTyp.TiCo Or classHT.eProzessorTyp.T121)
         Me.Name = Name
         Me.Prozessor = Prozessor
         Me.Token = Token
      End Sub
   End Class

#Region "Member"

   Public Hashtable As New Hashtable

   ''' <summary>
   ''' Created only when the first "_" or "%" name is entered, so it stays Nothing for a table
   ''' without such names.
   ''' </summary>
   Public Autovervollstaendigungstexte As List(Of String) = Nothing '=Nothing initialisiert Feld bei jeder neu instanziierten Instanz

#End Region 'Member

#Region "Sub New"

   Protected Sub New()

   End Sub

#End Region 'Sub New

#Region "Suchproz und Comp. Direktives Proze intialisieren"

   <Flags()> _
   Public Enum eProzessorTyp
      Transputer_mit_Float = 1
      Transputer_ohne_Float = 2
      T9 = 4
      T10 = 8
      T11 = 16
      T12 = 32
      TiCo = 64
      T121 = 128 ' nach 64 (Reihenfolge)
   End Enum


   ''' <summary>
   ''' Combined masks for cEintrag. For example, abT9 is 4+8+16+32+128 = 188, and ohneTiCo is 255
   ''' minus 64 = 191.
   ''' </summary>
   Public Function abT9() As eProzessorTyp
      Return (eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121)
   End Function
   Public Function AlleOhneT12() As eProzessorTyp
      Return eProzessorTyp.Transputer_ohne_Float Or eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.TiCo Or eProzessorTyp.T121
   End Function
   Public Function AlleOhneT12undTiCo() As eProzessorTyp
      Return eProzessorTyp.Transputer_ohne_Float Or eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T121
   End Function

   Public Function abT11() As eProzessorTyp
      Return (eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121)
   End Function

   Public Function alleTransputer() As eProzessorTyp
      Return (eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float)
   End Function

   Public Function ohneTiCo() As eProzessorTyp
      Return eProzessorTyp.Transputer_ohne_Float Or eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121
   End Function

#End Region 'Suchproz und Comp. Direktives Proze intialisieren

#Region "Do-Task"

   ''' <summary>
   ''' Looks up Value in lower case. On a miss it returns False and leaves key unchanged; on a hit
   ''' it unboxes the stored ID.
   ''' </summary>
   Public Function inTable(ByVal Value As String, ByRef key As Integer) As Boolean
      Dim o As Object = Hashtable(Value.ToLower)
      If o Is Nothing Then Return False
      key = CInt(o)
      Return True
   End Function

   ''' <summary>
   ''' A "_name" is added to the completion list and entered as "name"; a "%name" goes to the list
   ''' only. The trailing colon is cut after the list entry is made, so "_name:" gives list text
   ''' "name:" and key "name". Hashtable.Add throws on an existing key, so each name can be entered
   ''' only once per table.
   ''' </summary>
   Protected Sub Eintragen(ByVal Text As String, ByVal ID As Integer)

      'für Autocomplete Window
      If Text.StartsWith("_") Or Text.StartsWith("%") Then ' muss vor text ohne _ definiert werden, weil schreibschutz aufheben
         Dim newText As String = Text.Remove(0, 1)
         If Autovervollstaendigungstexte Is Nothing Then Autovervollstaendigungstexte = New List(Of String)
         Autovervollstaendigungstexte.Add(newText) ' Text ohne unterstrich einfügen
         If Text.StartsWith("%") Then Exit Sub ' Text mit prozent ist alternate key, nur im utovervollständigungstext dafür
         Text = newText ' Text ohne unterstrich weiter einfügen
      End If


      ' : entfernen
      If Text.EndsWith(":") Then Text = Text.Substring(0, Text.Length - 1)

      'hashcode
      Hashtable.Add(Text.ToLower, ID)

   End Sub

   Public Sub Strings_Eintragen(ByVal Strings() As String, ByVal ID As Integer)
      For Each N As String In Strings
         Eintragen(N, ID)
      Next
   End Sub

   Public Sub ResWorte_Eintragen(ByVal Eintraege() As cEintrag, ByVal Prozessor As eProzessorTyp)
      For Each E As cEintrag In Eintraege
         ' A dot is written to the console for each name starting with "%#", whatever its
         ' processor mask.
         If E.Name.StartsWith("%#") Then
            Console.Write(".")
         End If
         ' An entry is added when its mask shares any bit with the target. For example, abT11
         ' (176) And T10 (8) is 0, so it is skipped, while abT11 And T12 (32) is 32, so it is
         ' entered.
         If (E.Prozessor And Prozessor) > 0 Then
            Eintragen(E.Name, CInt(E.Token))
         End If
      Next
   End Sub

#End Region 'Do-Task

End Class
End Namespace
