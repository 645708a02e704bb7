' Builds tooltip content as a text plus a parallel array of style codes, where ColorData(i) styles
' Text(i). The constructor picks an encoder by eTyp: CodierenHTML turns <b>, </b> and <br> markup
' into codes 18 (bold) and 0 (normal), CodierenParser lets a parser fill the codes, and
' CodierenText and CodierenTextFett give the whole string one code. Anhaengen and NeueZeile join
' instances, and AsToolTipString turns the result into one string.
Namespace ADbasic6
Public Class ADwinToolTipInfo
   Public Text As String = ""
   Public ColorData() As Short = New Short() {}


   ''' <summary>
   ''' Shared prefix that the constructor puts in front of every string it encodes, except for Leer.
   ''' Changing it affects every instance built afterwards, including the line break that NeueZeile
   ''' adds.
   ''' </summary>
   Public Shared Einrueckung As String = ""

   ''' <summary>
   ''' Grows ColorData by A's length and copies A behind the old codes. For example, 3 existing
   ''' codes and an A of 2 give 5 codes, with A at indexes 3 and 4. Only the codes change, so the
   ''' caller appends the matching text itself, as Anhaengen does.
   ''' </summary>
   Public Sub ArrayAnhaengen(ByVal A() As Short)
      Dim n1 As Integer = Me.ColorData.GetLength(0)
      Dim n2 As Integer = A.GetLength(0)
      Array.Resize(Me.ColorData, n1 + n2)
      A.CopyTo(Me.ColorData, n1)
   End Sub

#Region "LexerTokenCodieren"

   ''' <summary>
   ''' Allocates one code per character and lets P.ParseText fill N from position 0. The parser's
   ''' _BenutzeCustomDraw flag is switched off for the call and then set back to the caller's value.
   ''' </summary>
   Public Sub CodierenParser(ByVal s As String, ByVal P As AdwinParser)
      Dim N(s.Length - 1) As Short
      Dim BenutzeCustomDrawAlt As Boolean = P._BenutzeCustomDraw
      P._BenutzeCustomDraw = False
      P.ParseText(0, 0, s, N)
      P._BenutzeCustomDraw = BenutzeCustomDrawAlt
      Me.ColorData = N
      Me.Text = s
   End Sub

   ''' <summary>
   ''' Marks each character with -1 (tag, dropped), 18 (bold) or 0 (normal), then removes the tags
   ''' and compacts the codes to fit the tag-free text. Because s is ByRef, a variable passed in is
   ''' rewritten to that text.
   ''' </summary>
   Public Sub CodierenHTML(ByRef s As String)
      Dim i, j As Integer

      'Wert  Eigenschaft
      '-1    Tag, wird entfernt
      '18    Text fett
      '0     Text normal

      Dim i1 As Integer
      Dim Colorstart As Integer = 0
      Dim colorEnd As Integer = 0

      Dim colorArray(s.Length - 1) As Short
      Dim neuesArray() As Short

      For i = 0 To s.Length - 1
         colorArray(i) = 0
      Next

      ' Handles <b>…</b> pairs from left to right and stops at the first missing tag, or when the
      ' next </b> comes before the next <b>. For "a<b>xy</b>c", indexes 1-3 and 6-9 get -1,
      ' indexes 4-5 get 18, and the search resumes at 10.
      While True
         colorEnd = s.IndexOf("<b>", Colorstart)
         If colorEnd = -1 Then Exit While
         i1 = s.IndexOf("</b>", Colorstart)
         If i1 = -1 Then Exit While
         If colorEnd > i1 Then Exit While
         For j = colorEnd To colorEnd + 2 'item start
            colorArray(j) = -1
         Next

         For j = colorEnd + 3 To i1 - 1 'item text
            colorArray(j) = 18
         Next

         For j = i1 To i1 + 3 'item end
            colorArray(j) = -1
         Next
         Colorstart = i1 + 4

      End While

      Colorstart = 0
      ' Each <br> becomes vbCrLf, two characters where there were four, so its first two positions
      ' keep code 0 for CR and LF and the last two are dropped.
      While True
         colorEnd = s.IndexOf("<br>", Colorstart)
         If colorEnd = -1 Then Exit While
         colorArray(colorEnd) = 0
         colorArray(colorEnd + 1) = 0
         colorArray(colorEnd + 2) = -1
         colorArray(colorEnd + 3) = -1
         Colorstart = colorEnd + 4
      End While

      ' These replacements have to remove exactly the characters marked -1, so that the count of
      ' kept codes equals the new length of s.
      s = s.Replace("<b>", "")
      s = s.Replace("</b>", "")
      s = s.Replace("<br>", vbCrLf)

      ReDim neuesArray(s.Length - 1)
      i = 0
      For Each b As Short In colorArray
         If Not b = -1 Then
            neuesArray(i) = b
            i = i + 1
         End If
      Next

      'erste neue Zeile cleanen
      colorEnd = s.IndexOf(vbCrLf)
      ' From the LF of the first line break to the end, every code that is not 13 is set to 0, and
      ' this method produces only 0 and 18. So bold survives only on the first line:
      ' "<b>Ab</b><br>x" gives codes 18,18,0,0,0.
      If colorEnd > -1 Then
         For j = colorEnd + 1 To s.Length - 1
            If neuesArray(j) = 13 Then
               'nothing
            Else
               neuesArray(j) = 0
            End If
         Next
      End If

      Me.ColorData = neuesArray
      Me.Text = s
   End Sub

   Public Sub CodierenText(ByRef s As String)
      Dim N(s.Length - 1) As Short
      For i As Integer = 0 To s.Length - 1
         N(i) = 0
      Next
      Me.ColorData = N
      Me.Text = s
   End Sub

   Public Sub CodierenTextFett(ByRef s As String)
      Dim N(s.Length - 1) As Short
      For i As Integer = 0 To s.Length - 1
         N(i) = 18
      Next
      Me.ColorData = N
      Me.Text = s
   End Sub

#End Region

   ''' <summary>
   ''' Gives ChrW(1), then the text, then each code as two digits. For example, Text "ab" with codes
   ''' {0,18} gives ChrW(1) &amp; "ab0018". An empty Text gives an empty string, whatever the codes.
   ''' </summary>
   Public Function AsToolTipString() As String
      If Me.Text = "" Then Return ""
      Dim tt As String = ChrW(1) & Me.Text
      For Each Number As Short In Me.ColorData
         tt &= Number.ToString("00")
      Next
      Return tt
   End Function


   Public Sub Anhaengen(ByVal ADTT As ADwinToolTipInfo)
      If ADTT Is Nothing Then Exit Sub
      Me.Text &= ADTT.Text
      ArrayAnhaengen(ADTT.ColorData)
   End Sub

   Public Enum eTyp
      HTML
      Parser
      Text
      TextFett
      Leer
   End Enum


   Public Sub New(ByVal s As String, ByVal Typ As eTyp, ByVal Parser As AdwinParser)
      s = s.Replace(vbTab, "  ")
      Select Case Typ
         Case eTyp.HTML

            CodierenHTML(Einrueckung & s)

         Case eTyp.Parser

            CodierenParser(Einrueckung & s, Parser)

         Case eTyp.Text

            CodierenText(Einrueckung & s)
         Case eTyp.TextFett

            CodierenTextFett(Einrueckung & s)
         Case eTyp.Leer

      End Select
   End Sub

   ''' <summary>
   ''' Goes through the constructor, so Einrueckung ends up in front of the appended vbCrLf, and all
   ''' of it gets code 0.
   ''' </summary>
   Public Sub NeueZeile()
      Anhaengen(New ADwinToolTipInfo(vbCrLf, eTyp.Text, Nothing))
   End Sub
End Class
End Namespace
