' Stand-in for the ADbasic compiler programs ADbasicCompiler.exe (processors T2..T11) and
' ADbasic_C.exe (T12, T12.1), as AlreVia.Compiler.ADbasicCompiler and the IDE start them.
' It answers /H and /VER with its version line, reads the switches (also from /MAKE"file") and the
' source, checks what it can see (blocks that are unknown, unclosed or closed without an opener,
' unknown sections, data declarations) and writes the process file that the device stand-in
' (stubs/adwin) loads. It translates no code.
' Messages: "Error: No: n <text> line: <source line> file: <file> line no.: <n>" on stderr and in
' <target>.ERR (exit code 1; 3 for a bad command line); on success <target>.WRN holds the warnings (also on stdout).
' The line numbers of messages count from the first line after the IDE's file header ("'<ADbasic Header" ..
' "'<Header End>"), as the IDE's editor shows the code. /OP (parameter scan) writes <target>.POR instead of the
' process file: per source line that uses Par_n, FPar_n or Data_n "<file line> <names> '<file>", the line
' counted from the top of the file (the IDE subtracts the header).
' /OCALLTREE writes <target>.T<p>T.CallTree instead: per section the Subs and Functions it calls, with depth (code size 0: no code is made).
' /DS (stack test) adds to the process file the stack the process uses at most, counted from the source (see StackUse).
<Assembly: Reflection.AssemblyVersion("1.0.0.0")>

Module Compiler

    Private ReadOnly Sections As String() = {"INIT", "EVENT", "FINISH", "LOWINIT"}
    Private ReadOnly Openers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"If", "EndIf"}, {"For", "Next"}, {"Do", "Until"}, {"SelectCase", "EndSelect"},
        {"Sub", "EndSub"}, {"Function", "EndFunction"}, {"Lib_Sub", "Lib_EndSub"},
        {"Lib_Function", "Lib_EndFunction"}, {"#If", "#EndIf"}}
    Private ReadOnly UnknownBlocks As String() = {"While", "Wend", "Loop", "Repeat", "ElseIf", "EndFor", "EndDo", "EndWhile"}

    Private Class Message
        Public Number As Integer, Text As String, LineText As String, LineNo As Integer
    End Class

    Private Errors As New List(Of Message)
    Private Warnings As New List(Of Message)

    Function Main() As Integer
        Dim args As List(Of String) = Environment.GetCommandLineArgs().Skip(1).ToList()
        Dim exeName As String = Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location)
        Dim t12Compiler As Boolean = exeName.StartsWith("ADbasic_C", StringComparison.OrdinalIgnoreCase)

        ' /MAKE"file" holds the switches when they are too long for the command line.
        Dim make As String = args.FirstOrDefault(Function(a) a.StartsWith("/MAKE", StringComparison.OrdinalIgnoreCase))
        If make IsNot Nothing Then
            Dim makeFile As String = LocalPath(make.Substring(5).Trim(""""c))
            args.Remove(make)
            If Not File.Exists(makeFile) Then Return Fail("Make file not found: " & makeFile)
            args.AddRange(SplitArguments(File.ReadAllText(makeFile, Encoding.GetEncoding("ISO-8859-1"))))
        End If

        If args.Count = 0 OrElse args.Any(Function(a) a.Equals("/H", StringComparison.OrdinalIgnoreCase) OrElse a.Equals("/VER", StringComparison.OrdinalIgnoreCase)) Then
            Console.WriteLine("ADbasicCompiler Version " & VersionText())
            If args.Any(Function(a) a.Equals("/H", StringComparison.OrdinalIgnoreCase)) OrElse args.Count = 0 Then
                Console.WriteLine("Usage: " & exeName & " /M|/L /S<system> /P<processor> [/PN<n>] [/PH|/PL<k>] [/PD<delay>] [/ET|/EE|/EN] [/O<n>] [/D] [/T] [/PS<n>] [/A""<target>""] ""<source>""")
                Console.WriteLine("  /M process (binary) file, /L library file; /P2 /P4 /P5 /P8 /P9 /P10 /P11" & If(t12Compiler, " /P12 /P121", ""))
            End If
            Return 0
        End If

        Dim library As Boolean = False, processor As String = "9", system As String = "SG"
        Dim processNo As Integer = 1, priority As String = "high", lowLevel As Integer = 0
        Dim delay As Integer = -1, trigger As String = "timer", debug As Boolean = False, timing As Boolean = False
        Dim stackSize As Integer = 0, version As Integer = 1, target As String = Nothing, source As String = Nothing
        Dim scan As Boolean = False, callTree As Boolean = False, stackTest As Boolean = False
        For Each a As String In args
            Dim u As String = a.ToUpperInvariant()
            ' On Linux a full path starts with "/" as a switch does: an existing file, or a name with a
            ' second "/", is the source.
            If Not a.StartsWith("/") OrElse File.Exists(a) OrElse (Not u.StartsWith("/A") AndAlso a.IndexOf("/"c, 1) > 0) Then
                source = LocalPath(a.Trim(""""c))
            ElseIf u = "/M" Then : library = False
            ElseIf u = "/L" Then : library = True
            ElseIf u = "/PH" Then : priority = "high"
            ElseIf u.StartsWith("/PL") Then : priority = "low" : Integer.TryParse(a.Substring(3), lowLevel)
            ElseIf u.StartsWith("/PN") Then : Integer.TryParse(a.Substring(3), processNo)
            ElseIf u.StartsWith("/PD") Then : Integer.TryParse(a.Substring(3), delay)
            ElseIf u.StartsWith("/PS") Then : Integer.TryParse(a.Substring(3), stackSize)
            ElseIf u = "/ET" Then : trigger = "timer"
            ElseIf u = "/EE" Then : trigger = "external"
            ElseIf u = "/EN" Then : trigger = "none"
            ElseIf u = "/OP" Then : scan = True
            ElseIf u = "/OCALLTREE" Then : callTree = True
            ElseIf u = "/D" Then : debug = True
            ElseIf u = "/DS" Then : stackTest = True
            ElseIf u = "/T" Then : timing = True
            ElseIf u.StartsWith("/V") Then : Integer.TryParse(a.Substring(2), version)
            ElseIf u.StartsWith("/A") Then : target = LocalPath(a.Substring(2).Trim(""""c))
            ElseIf Regex.IsMatch(u, "^/P\d+$") Then : processor = u.Substring(2)
            ElseIf Regex.IsMatch(u, "^/S[A-Z]+$") Then : system = u.Substring(1)
            End If
            ' Other switches (/O.., /LG, /LE, /EO, /FS, /CO.., /OPT1 ...) change nothing the stand-in produces.
        Next

        Dim processorId As Integer, code As String
        Select Case processor
            Case "2" : processorId = 2 : code = "2"
            Case "4" : processorId = 4 : code = "4"
            Case "5" : processorId = 146 : code = "5"
            Case "8" : processorId = 8 : code = "8"
            Case "9" : processorId = 1000 : code = "9"
            Case "10" : processorId = 1010 : code = "A"
            Case "11" : processorId = 1011 : code = "B"
            Case "12" : processorId = 1012 : code = "C"
            Case "121" : processorId = 10121 : code = "C1"
            Case Else : Return Fail("Unknown processor /P" & processor)
        End Select
        If t12Compiler <> (processorId = 1012 OrElse processorId = 10121) Then
            Return Fail(exeName & " does not compile for processor /P" & processor)
        End If
        If source Is Nothing Then Return Fail("No source file given.")
        If processNo < 1 OrElse processNo > 15 Then Return Fail("Process number must be 1..15: " & processNo)

        Dim ext As String
        If library Then
            ext = If(processorId = 10121, ".1.LIC", ".LI" & code)
        Else
            ext = ".T" & code & " 1234567890ABCDE".Chars(processNo)
        End If
        Dim output As String = If(target, Path.Combine(Path.GetDirectoryName(Path.GetFullPath(source)), Path.GetFileNameWithoutExtension(source))) & ext
        Dim errFile As String = Path.ChangeExtension(output, ".ERR"), wrnFile As String = Path.ChangeExtension(output, ".WRN")
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(output)))
        For Each f As String In {output, errFile, wrnFile}
            If File.Exists(f) Then File.Delete(f)
        Next
        If Not File.Exists(source) Then Return Fail("Source file not found: " & source)

        Dim fileLines As String() = File.ReadAllLines(source, Encoding.GetEncoding("ISO-8859-1"))
        Dim header As Integer = 0
        If fileLines.Length > 0 AndAlso fileLines(0).StartsWith("'<ADbasic Header", StringComparison.OrdinalIgnoreCase) Then
            header = Array.FindIndex(fileLines, Function(l) l.Trim().StartsWith("'<Header End>", StringComparison.OrdinalIgnoreCase)) + 1
        End If
        Dim lines As String() = fileLines.Skip(header).ToArray()
        Dim datas As New List(Of String), names As New List(Of String)
        Dim sourceDelay As Integer = Check(lines, processorId, library, datas, names)

        If Errors.Count > 0 Then
            WriteMessages(errFile, Errors, source, "Error", Console.Error)
            Return 1
        End If
        WriteMessages(wrnFile, Warnings, source, "Warning", Console.Out)
        If scan Then
            WriteUses(Path.ChangeExtension(output, ".POR"), fileLines, source)
            Return 0
        End If
        If callTree Then
            WriteCallTree(Path.ChangeExtension(output, ".T" & code & "T.CallTree"), lines, source)
            Return 0
        End If

        Dim sb As New StringBuilder()
        sb.AppendLine(If(library, "ADwin stand-in library file", "ADwin stand-in process file") & ", written by the compiler stand-in (stubs/compiler).")
        sb.AppendLine("source=" & Path.GetFullPath(source))
        sb.AppendLine("processor=" & processorId)
        sb.AppendLine("system=" & system)
        If library Then
            For Each n As String In names
                sb.AppendLine("export=" & n)
            Next
        Else
            sb.AppendLine("process=" & processNo)
            sb.AppendLine("priority=" & priority)
            sb.AppendLine("lowlevel=" & lowLevel)
            sb.AppendLine("delay=" & If(delay > 0, delay, If(sourceDelay > 0, sourceDelay, 1000)))
            sb.AppendLine("trigger=" & trigger)
            sb.AppendLine("debug=" & If(debug, 1, 0))
            sb.AppendLine("timing=" & If(timing, 1, 0))
            sb.AppendLine("stacksize=" & stackSize)
            If stackTest Then
                sb.AppendLine("stacktest=1")
                sb.AppendLine("stackuse=" & StackUse(lines, processorId))
            End If
            sb.AppendLine("version=" & version)
            For Each d As String In datas
                sb.AppendLine("data=" & d)
            Next
        End If
        ' A process file holds whole 32-bit words, as the device's loader and bootloader take them.
        sb.Append(ControlChars.Lf, (4 - sb.Length Mod 4) Mod 4)
        File.WriteAllText(output, sb.ToString(), Encoding.GetEncoding("ISO-8859-1"))
        Return 0
    End Function

    ''' <summary>
    ''' The stack test's figure: the bytes of stack the process uses at most, the deepest chain of calls
    ''' from a section. A section takes 8 bytes (return address and frame), each call 8 more with its
    ''' parameters and local variables: 4 bytes a value, 8 for Float64, Int64 and, on T12/T12.1, Float;
    ''' a String 1 a character; an array its elements.
    ''' </summary>
    Private Function StackUse(lines As String(), processorId As Integer) As Integer
        Dim defines As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim frames As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Dim calls As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        Dim bytes As Func(Of String, Integer, Integer) =
            Function(type, count) count * If(Regex.IsMatch(type, "^(Float64|Int64)$", RegexOptions.IgnoreCase) OrElse
                (type.Equals("Float", StringComparison.OrdinalIgnoreCase) AndAlso (processorId = 1012 OrElse processorId = 10121)), 8,
                If(type.Equals("String", StringComparison.OrdinalIgnoreCase), 1, 4))
        ' First the routines with their frames, then who calls whom ("" stands for the sections).
        Dim owner As String = ""
        For Each raw As String In lines
            Dim s As String = StripComment(raw).Trim()
            Dim m As Match = Regex.Match(s, "^#Define\s+(\w+)\s+(.+)$", RegexOptions.IgnoreCase)
            If m.Success Then defines(m.Groups(1).Value) = m.Groups(2).Value.Trim()
            m = Regex.Match(s, "^(?:Lib_)?(?:Sub|Function)\s+(\w+)\s*(?:\((.*)\))?", RegexOptions.IgnoreCase)
            If m.Success Then
                owner = m.Groups(1).Value
                frames(owner) = 8
                For Each param As String In m.Groups(2).Value.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim t As Match = Regex.Match(param, "(ByRef\b|\[)?.*\bAs\s+(\w+)", RegexOptions.IgnoreCase)
                    frames(owner) += If(t.Groups(1).Success, 4, bytes(t.Groups(2).Value, 1))
                Next
            ElseIf Regex.IsMatch(s, "^(Lib_)?End(Sub|Function)\b", RegexOptions.IgnoreCase) Then
                owner = ""
            ElseIf owner <> "" Then
                m = Regex.Match(s, "^Dim\s+(.+?)\s+As\s+(\w+)", RegexOptions.IgnoreCase)
                For Each name As String In If(m.Success, m.Groups(1).Value.Split(","c), {})
                    Dim size As Match = Regex.Match(name, "\[\s*(\w+)\s*\]")
                    frames(owner) += bytes(m.Groups(2).Value, If(size.Success, Math.Max(SizeValue(size.Groups(1).Value, defines), 1), 1))
                Next
            End If
        Next
        owner = ""
        For Each raw As String In lines
            Dim s As String = Regex.Replace(StripComment(raw), """[^""]*""", "")
            Dim head As Match = Regex.Match(s.Trim(), "^(?:Lib_)?(?:Sub|Function)\s+(\w+)", RegexOptions.IgnoreCase)
            If head.Success Then owner = head.Groups(1).Value : Continue For
            If Regex.IsMatch(s.Trim(), "^(Lib_)?End(Sub|Function)\b", RegexOptions.IgnoreCase) Then owner = "" : Continue For
            If Not calls.ContainsKey(owner) Then calls(owner) = New List(Of String)
            ' A function's own name in its body is its result, and no routine calls itself.
            calls(owner).AddRange(Regex.Matches(s, "\b\w+\b").Cast(Of Match)().Select(Function(x) x.Value).Where(Function(w) frames.ContainsKey(w) AndAlso Not w.Equals(owner, StringComparison.OrdinalIgnoreCase)))
        Next
        Dim depth As Func(Of String, HashSet(Of String), Integer) = Nothing
        depth = Function(r, seen)
                    If Not calls.ContainsKey(r) Then Return 0
                    Return calls(r).Where(Function(c) Not seen.Contains(c)).Select(Function(c) frames(c) + depth(c, New HashSet(Of String)(seen.Concat({c}), StringComparer.OrdinalIgnoreCase))).DefaultIfEmpty(0).Max()
                End Function
        Return 8 + depth("", New HashSet(Of String)(StringComparer.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Goes through the source line by line. Returns the Processdelay set in the source (or -1) and
    ''' fills datas with "nr typecode size [fifo]" and names with the Subs and Functions.
    ''' </summary>
    Private Function Check(lines As String(), processorId As Integer, library As Boolean, datas As List(Of String), names As List(Of String)) As Integer
        Dim stack As New Stack(Of KeyValuePair(Of String, Integer))
        Dim defines As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim sourceDelay As Integer = -1, hasEvent As Boolean = False
        Dim declared As New HashSet(Of Integer)
        For i As Integer = 0 To lines.Length - 1
            Dim lineNo As Integer = i + 1, raw As String = lines(i)
            Dim s As String = StripComment(raw).Trim()
            If s = "" Then Continue For
            Dim m As Match = Regex.Match(s, "^#Define\s+(\w+)\s+(.+)$", RegexOptions.IgnoreCase)
            If m.Success Then defines(m.Groups(1).Value) = m.Groups(2).Value.Trim() : Continue For

            ' Section labels close nothing: every block must end before the next section.
            m = Regex.Match(s, "^(\w+)\s*:$")
            If m.Success AndAlso Sections.Contains(m.Groups(1).Value.ToUpperInvariant()) Then
                For Each open As KeyValuePair(Of String, Integer) In stack
                    AddError(3, "Block '" & open.Key & "' is not closed before section " & m.Groups(1).Value & ": (line " & lineNo & ")", lines(open.Value - 1), open.Value)
                Next
                stack.Clear()
                If m.Groups(1).Value.ToUpperInvariant() = "EVENT" Then hasEvent = True
                Continue For
            End If

            Dim first As String = Regex.Match(s, "^#?\w+").Value
            If first.Equals("End", StringComparison.OrdinalIgnoreCase) Then
                Dim second As String = Regex.Match(s, "^End\s+(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
                If second <> "" Then
                    AddError(1, "Unknown block end 'End " & second & "'", raw, lineNo)
                End If
                Continue For
            End If
            If UnknownBlocks.Contains(first, StringComparer.OrdinalIgnoreCase) Then
                AddError(1, "Unknown block '" & first & "'", raw, lineNo)
                Continue For
            End If

            If Openers.ContainsKey(first) Then
                stack.Push(New KeyValuePair(Of String, Integer)(first, lineNo))
                If Regex.IsMatch(first, "^(Lib_)?(Sub|Function)$", RegexOptions.IgnoreCase) Then
                    names.Add(Regex.Match(s, "^\S+\s+(\w+)").Groups(1).Value)
                End If
                If first.Equals("If", StringComparison.OrdinalIgnoreCase) AndAlso Not Regex.IsMatch(s, "\bThen\s*$", RegexOptions.IgnoreCase) Then
                    AddError(4, "'If' needs 'Then' at the end of the line", raw, lineNo)
                End If
            ElseIf Openers.ContainsValue(first) OrElse Openers.Values.Contains(first, StringComparer.OrdinalIgnoreCase) Then
                If stack.Count = 0 OrElse Not Openers(stack.Peek().Key).Equals(first, StringComparison.OrdinalIgnoreCase) Then
                    Dim opener As String = Openers.First(Function(p) p.Value.Equals(first, StringComparison.OrdinalIgnoreCase)).Key
                    AddError(2, "'" & first & "' without '" & opener & "'" & If(stack.Count > 0, " (open block: '" & stack.Peek().Key & "' in line " & stack.Peek().Value & ")", ""), raw, lineNo)
                Else
                    stack.Pop()
                End If
            ElseIf Regex.IsMatch(first, "^(Else|Case|CaseElse)$", RegexOptions.IgnoreCase) Then
                Dim need As String = If(first.Equals("Else", StringComparison.OrdinalIgnoreCase), "If", "SelectCase")
                If stack.Count = 0 OrElse Not stack.Peek().Key.Equals(need, StringComparison.OrdinalIgnoreCase) Then
                    AddError(2, "'" & first & "' outside of a '" & need & "' block", raw, lineNo)
                End If
            ElseIf first.Equals("Dim", StringComparison.OrdinalIgnoreCase) Then
                DeclareData(s, raw, lineNo, processorId, defines, datas, declared)
            End If

            m = Regex.Match(s, "^Processdelay\s*=\s*(\d+)\s*$", RegexOptions.IgnoreCase)
            If m.Success Then sourceDelay = CInt(m.Groups(1).Value)
        Next
        For Each open As KeyValuePair(Of String, Integer) In stack
            AddError(3, "Block '" & open.Key & "' is not closed", lines(open.Value - 1), open.Value)
        Next
        If Not library AndAlso Not hasEvent AndAlso Errors.Count = 0 Then
            AddError(5, "The process has no 'Event:' section", "", 0)
        End If
        Return sourceDelay
    End Function

    ''' <summary>
    ''' Dim Data_n[size] [[size2]] As type [As Fifo]: collects the global arrays, the ones the device
    ''' stand-in declares on load. Type codes: 1 Byte/Char, 2 Short, 4 Long, 5 Float32, 6 Float64,
    ''' 7 Int64, 8 String; Float is 6 on T12/T12.1 and 5 elsewhere.
    ''' </summary>
    Private Sub DeclareData(s As String, raw As String, lineNo As Integer, processorId As Integer, defines As Dictionary(Of String, String), datas As List(Of String), declared As HashSet(Of Integer))
        Dim m As Match = Regex.Match(s, "^Dim\s+Data_(\d+)\s*\[\s*(\w+)\s*\](?:\s*\[\s*(\w+)\s*\])?\s+As\s+(\w+)(\s+As\s+Fifo)?", RegexOptions.IgnoreCase)
        If Not m.Success Then Return
        Dim nr As Integer = CInt(m.Groups(1).Value)
        Dim size As Integer = SizeValue(m.Groups(2).Value, defines)
        If m.Groups(3).Success Then size *= SizeValue(m.Groups(3).Value, defines)
        Dim type As Integer
        Select Case m.Groups(4).Value.ToUpperInvariant()
            Case "BYTE", "CHAR" : type = 1
            Case "SHORT" : type = 2
            Case "LONG", "INTEGER" : type = 4
            Case "FLOAT" : type = If(processorId = 1012 OrElse processorId = 10121, 6, 5)
            Case "FLOAT32" : type = 5
            Case "FLOAT64" : type = 6
            Case "INT64" : type = 7
            Case "STRING" : type = 8
            Case Else
                AddError(6, "Unknown data type '" & m.Groups(4).Value & "'", raw, lineNo)
                Return
        End Select
        If nr < 1 OrElse nr > 255 Then
            AddError(7, "Data number must be 1..255: Data_" & nr, raw, lineNo)
        ElseIf Not declared.Add(nr) Then
            AddError(8, "Data_" & nr & " is declared twice", raw, lineNo)
        ElseIf size > 0 Then
            datas.Add(nr & " " & type & " " & size & If(m.Groups(5).Success, " fifo", ""))
        End If
    End Sub

    Private Function SizeValue(token As String, defines As Dictionary(Of String, String)) As Integer
        Dim v As Integer
        If defines.ContainsKey(token) Then token = defines(token)
        Return If(Integer.TryParse(token, v), v, 0)
    End Function

    ''' <summary>Removes a ' comment and a Rem line, outside of string literals.</summary>
    Private Function StripComment(line As String) As String
        If Regex.IsMatch(line, "^\s*Rem\b", RegexOptions.IgnoreCase) Then Return ""
        Dim inString As Boolean = False
        For i As Integer = 0 To line.Length - 1
            If line(i) = """"c Then inString = Not inString
            If line(i) = "'"c AndAlso Not inString Then Return line.Substring(0, i)
        Next
        Return line
    End Function

    Private Sub AddError(number As Integer, text As String, lineText As String, lineNo As Integer)
        Errors.Add(New Message With {.Number = number, .Text = text, .LineText = lineText.Trim(), .LineNo = lineNo})
    End Sub

    Private Sub WriteMessages(file As String, list As List(Of Message), source As String, kind As String, writer As TextWriter)
        Dim sb As New StringBuilder()
        For Each m As Message In list.OrderBy(Function(x) x.LineNo)
            Dim line As String = String.Format("{0}: No: {1} {2} line: {3} file: {4} line no.: {5}", kind, m.Number, m.Text, m.LineText, Path.GetFullPath(source), m.LineNo)
            writer.Write(line & vbCrLf)
            sb.Append(line & vbCrLf)
        Next
        IO.File.WriteAllText(file, sb.ToString(), Encoding.GetEncoding("ISO-8859-1"))
    End Sub

    ''' <summary>The parameter scan's file: the Par_n, FPar_n and Data_n of each line, with the file line and name.</summary>
    Private Sub WriteUses(porFile As String, fileLines As String(), source As String)
        Dim sb As New StringBuilder()
        For i As Integer = 0 To fileLines.Length - 1
            Dim uses As String() = Regex.Matches(StripComment(fileLines(i)), "\b(F?Par|Data)_\d+\b", RegexOptions.IgnoreCase).Cast(Of Match)().Select(Function(x) x.Value).Distinct(StringComparer.OrdinalIgnoreCase).ToArray()
            If uses.Length > 0 Then sb.Append((i + 1) & " " & String.Join(" ", uses) & " '" & Path.GetFileName(source) & vbCrLf)
        Next
        IO.File.WriteAllText(porFile, sb.ToString(), Encoding.GetEncoding("ISO-8859-1"))
    End Sub

    ''' <summary>
    ''' The call tree file: per section "n;S;<SECTION>;DM_LOCAL;;x", then per call in the section, and
    ''' in the routine it calls, "n;<MS|MF|LS|LF>;<name>;<call line>;<file>;<depth>;0;<definition line>;<file>"
    ''' (depth 0 for a call from the section; lines as in the messages). Only routines of this source are known.
    ''' </summary>
    Private Sub WriteCallTree(treeFile As String, lines As String(), source As String)
        Dim routines As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To lines.Length - 1
            Dim m As Match = Regex.Match(StripComment(lines(i)).Trim(), "^(?:Lib_)?(?:Sub|Function)\s+(\w+)", RegexOptions.IgnoreCase)
            If m.Success Then routines(m.Groups(1).Value) = i
        Next
        Dim fileName As String = Path.GetFullPath(source), sb As New StringBuilder(), n As Integer = 0
        Dim isEnd As Func(Of String, Boolean) = Function(l) Regex.IsMatch(StripComment(l).Trim(), "^(Lib_)?End(Sub|Function)\b", RegexOptions.IgnoreCase)
        ' The calls in lines first..last, each followed by the calls in its routine one level deeper.
        Dim calls As Action(Of Integer, Integer, Integer, List(Of String)) = Nothing
        calls = Sub(first, last, depth, callers)
                    For i As Integer = first To last
                        Dim s As String = Regex.Replace(StripComment(lines(i)), """[^""]*""", "")
                        For Each t As Match In Regex.Matches(s, "\b\w+\b")
                            ' A function's own name in its body is its result, and no routine calls itself.
                            If Not routines.ContainsKey(t.Value) OrElse callers.Contains(t.Value, StringComparer.OrdinalIgnoreCase) Then Continue For
                            Dim def As Integer = routines(t.Value)
                            Dim head As Match = Regex.Match(StripComment(lines(def)).Trim(), "^(Lib_)?(Sub|Function)\s+(\w+)", RegexOptions.IgnoreCase)
                            Dim kind As String = If(head.Groups(1).Success, "L", "M") & head.Groups(2).Value.Substring(0, 1).ToUpperInvariant()
                            sb.Append(n & ";" & kind & ";" & head.Groups(3).Value & ";" & (i + 1) & ";" & fileName & ";" & depth & ";0;" & (def + 1) & ";" & fileName & vbCrLf)
                            n += 1
                            Dim ende As Integer = Array.FindIndex(lines, def + 1, Function(l) isEnd(l))
                            calls(def + 1, If(ende < 0, lines.Length, ende) - 1, depth + 1, callers.Concat({head.Groups(3).Value}).ToList())
                        Next
                    Next
                End Sub
        ' A section runs to the next section label; a routine written inside it is not part of it.
        Dim section As String = Nothing, start As Integer = 0, outer As String = Nothing
        For i As Integer = 0 To lines.Length
            Dim s As String = If(i < lines.Length, StripComment(lines(i)).Trim(), "")
            Dim label As Match = Regex.Match(s, "^(\w+)\s*:$")
            Dim isLabel As Boolean = label.Success AndAlso Sections.Contains(label.Groups(1).Value.ToUpperInvariant())
            Dim isHead As Boolean = Regex.IsMatch(s, "^(Lib_)?(Sub|Function)\s", RegexOptions.IgnoreCase)
            If section IsNot Nothing AndAlso (isLabel OrElse isHead OrElse i = lines.Length) Then calls(start, i - 1, 0, New List(Of String))
            If isLabel Then
                section = label.Groups(1).Value.ToUpperInvariant() : start = i + 1
                sb.Append(n & ";S;" & section & ";DM_LOCAL;;x" & vbCrLf)
                n += 1
            ElseIf isHead Then
                outer = section : section = Nothing
            ElseIf outer IsNot Nothing AndAlso isEnd(s) Then
                section = outer : outer = Nothing : start = i + 1
            End If
        Next
        IO.File.WriteAllText(treeFile, sb.ToString(), Encoding.GetEncoding("ISO-8859-1"))
    End Sub

    Private Function Fail(text As String) As Integer
        Console.Error.Write("Error: " & text & vbCrLf)
        Return 3
    End Function

    ''' <summary>Callers on Windows write paths with backslashes; here they become local paths.</summary>
    Private Function LocalPath(p As String) As String
        If Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\"c, "/"c)
        Return p
    End Function

    Private Function SplitArguments(text As String) As IEnumerable(Of String)
        Return Regex.Matches(text, "(?:[^\s""]+|""[^""]*"")+").Cast(Of Match)().Select(Function(x) x.Value.Replace("""", ""))
    End Function

    Private Function VersionText() As String
        Dim exe As String = Reflection.Assembly.GetEntryAssembly().Location
        Dim v As Version = Reflection.Assembly.GetEntryAssembly().GetName().Version
        Return v.Major & "." & v.Minor & "." & v.Build & " " & File.GetLastWriteTime(exe).ToString("yyyy.MM.dd")
    End Function

End Module
