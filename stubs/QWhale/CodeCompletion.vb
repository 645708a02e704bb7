' Stand-in for the outside syntax-editor component, namespace QWhale.Syntax.CodeCompletion: the
' lists a parser fills for code completion (members, parameter info, quick info, code snippets).
' Written from the calls of AdwinParser and ClassStruktur.
Imports System.Xml

Namespace QWhale.Syntax.CodeCompletion

    ''' <summary>Something the completion box or hint can show.</summary>
    Public Interface ICodeCompletionProvider
        ReadOnly Property Count As Integer
        ''' <summary>Text shown for item index.</summary>
        Function GetDisplayText(index As Integer) As String
        ''' <summary>Text inserted for item index.</summary>
        Function GetInsertText(index As Integer) As String
        Function GetDescription(index As Integer) As String
        Function GetImageIndex(index As Integer) As Integer
        ReadOnly Property Images As ImageList
    End Interface

    Public Interface ICodeCompletionRepository
    End Interface

    ''' <summary>Repository over a syntax tree (the tree itself is the parser's business).</summary>
    Public Class ReflectionRepository
        Implements ICodeCompletionRepository
        Public ReadOnly CaseSensitive As Boolean
        Public ReadOnly SyntaxTree As Object
        Public Sub New(caseSensitive As Boolean, syntaxTree As Object)
            Me.CaseSensitive = caseSensitive
            Me.SyntaxTree = syntaxTree
        End Sub
    End Class

    Public Interface IParameterMember
        Property Name As String
        Property Text As String
        Property Description As String
    End Interface

    Public Class ParameterMember
        Implements IParameterMember
        Public Property Name As String = "" Implements IParameterMember.Name
        Public Property Text As String = "" Implements IParameterMember.Text
        Public Property Description As String = "" Implements IParameterMember.Description
    End Class

    Public Class ParameterMembers
        Inherits List(Of IParameterMember)
        Public Function AddParameterMember() As IParameterMember
            Dim p As New ParameterMember
            Add(p)
            Return p
        End Function
    End Class

    Public Interface IListMember
        Property Name As String
        Property DisplayText As String
        Property Description As String
        Property ImageIndex As Integer
        Property Qualifier As String
        Property CustomData As Object
        Property Parameters As ParameterMembers
        Property CurrentParamIndex As Integer
        Function GetParamText(useFormatting As Boolean) As String
    End Interface

    Public Class ListMember
        Implements IListMember
        Public Property Name As String = "" Implements IListMember.Name
        Public Property DisplayText As String = "" Implements IListMember.DisplayText
        Public Property Description As String = "" Implements IListMember.Description
        Public Property ImageIndex As Integer = -1 Implements IListMember.ImageIndex
        Public Property Qualifier As String = "" Implements IListMember.Qualifier
        Public Property CustomData As Object Implements IListMember.CustomData
        Public Property Parameters As ParameterMembers Implements IListMember.Parameters
        Public Property CurrentParamIndex As Integer Implements IListMember.CurrentParamIndex

        ''' <summary>The parameter hint: name(parameters) qualifier.</summary>
        Public Overridable Function GetParamText(useFormatting As Boolean) As String Implements IListMember.GetParamText
            Dim sb As New System.Text.StringBuilder(If(DisplayText <> "", DisplayText, Name))
            sb.Append("(")
            If Parameters IsNot Nothing Then
                For i As Integer = 0 To Parameters.Count - 1
                    If i > 0 Then sb.Append(", ")
                    sb.Append(Parameters(i).Text)
                Next
            End If
            sb.Append(")")
            If Qualifier <> "" Then sb.Append(" ").Append(Qualifier)
            Return sb.ToString
        End Function
    End Class

    ''' <summary>The list of a completion box.</summary>
    Public Class ListMembers
        Implements ICodeCompletionProvider
        Private ReadOnly _items As New List(Of IListMember)

        Public Property ShowDescriptions As Boolean = True
        Public Property ShowQualifiers As Boolean = True
        Public Property ShowResults As Boolean = True
        Public Property SelIndex As Integer = -1
        Public Property Images As ImageList Implements ICodeCompletionProvider.Images

        Public Overridable Function CreateListMember() As IListMember
            Return New ListMember
        End Function

        Public Function AddListMember() As IListMember
            Dim m As IListMember = CreateListMember()
            _items.Add(m)
            Return m
        End Function

        Public ReadOnly Property Count As Integer Implements ICodeCompletionProvider.Count
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As IListMember
            Get
                Return _items(index)
            End Get
        End Property

        Public Overridable Function GetDisplayText(index As Integer) As String Implements ICodeCompletionProvider.GetDisplayText
            Dim m As IListMember = _items(index)
            Dim s As String = If(String.IsNullOrEmpty(m.DisplayText), m.Name, m.DisplayText)
            If ShowQualifiers AndAlso Not String.IsNullOrEmpty(m.Qualifier) Then s &= " " & m.Qualifier
            Return s
        End Function

        Public Function GetInsertText(index As Integer) As String Implements ICodeCompletionProvider.GetInsertText
            Return _items(index).Name
        End Function

        Public Overridable Function GetDescription(index As Integer) As String Implements ICodeCompletionProvider.GetDescription
            If Not ShowDescriptions Then Return ""
            Return _items(index).Description
        End Function

        Public Function GetImageIndex(index As Integer) As Integer Implements ICodeCompletionProvider.GetImageIndex
            Return _items(index).ImageIndex
        End Function
    End Class

    ''' <summary>Parameter hints: each member's GetParamText is shown.</summary>
    Public Class ParameterInfo
        Inherits ListMembers
        Public Property ShowParams As Boolean = True

        Public Overrides Function GetDisplayText(index As Integer) As String
            Return Item(index).GetParamText(True)
        End Function
        Public Overrides Function GetDescription(index As Integer) As String
            Return Item(index).GetParamText(True)
        End Function
    End Class

    ''' <summary>A tooltip text.</summary>
    Public Class QuickInfo
        Implements ICodeCompletionProvider
        Public Property Text As String = ""
        Public ReadOnly Property Count As Integer Implements ICodeCompletionProvider.Count
            Get
                Return If(String.IsNullOrEmpty(Text), 0, 1)
            End Get
        End Property
        Public Function GetDisplayText(index As Integer) As String Implements ICodeCompletionProvider.GetDisplayText
            Return Text
        End Function
        Public Function GetInsertText(index As Integer) As String Implements ICodeCompletionProvider.GetInsertText
            Return ""
        End Function
        Public Function GetDescription(index As Integer) As String Implements ICodeCompletionProvider.GetDescription
            Return Text
        End Function
        Public Function GetImageIndex(index As Integer) As Integer Implements ICodeCompletionProvider.GetImageIndex
            Return -1
        End Function
        Public ReadOnly Property Images As ImageList Implements ICodeCompletionProvider.Images
            Get
                Return Nothing
            End Get
        End Property
    End Class

    Public Class CodeSnippetHeader
        Public Property Title As String = ""
        Public Property Author As String = ""
        Public Property Description As String = ""
        Public Property Shortcut As String = ""
    End Class

    Public Class CodeSnippetCode
        Public Property Code As String = ""
    End Class

    Public Class CodeSnippet
        Public ReadOnly Property Header As New CodeSnippetHeader
        Public ReadOnly Property Code As New CodeSnippetCode
    End Class

    ''' <summary>A folder of snippets and further folders.</summary>
    Public Class CodeSnippetMember
        Public Property Name As String = ""
        Public ReadOnly Property SnippetsAndMembers As New ArrayList
    End Class

    ''' <summary>
    ''' Code snippets read from an XML file: CodeSnippet elements (Header/Title, Header/Author,
    ''' Snippet/Code) at any depth, grouped by CodeSnippetMember elements (attribute Name).
    ''' </summary>
    Public Class CodeSnippets
        Inherits ArrayList
        Implements ICodeCompletionProvider

        Public Sub LoadFile(fileName As String)
            Dim doc As New XmlDocument
            doc.Load(fileName)
            Clear()
            Fill(doc.DocumentElement, Me)
        End Sub

        Private Shared Function Child(e As XmlElement, name As String) As XmlElement
            For Each n As XmlNode In e.ChildNodes
                If TypeOf n Is XmlElement AndAlso String.Equals(n.LocalName, name, StringComparison.OrdinalIgnoreCase) Then Return DirectCast(n, XmlElement)
            Next
            Return Nothing
        End Function

        Private Shared Sub Fill(parent As XmlElement, target As IList)
            If parent Is Nothing Then Return
            For Each n As XmlNode In parent.ChildNodes
                Dim e As XmlElement = TryCast(n, XmlElement)
                If e Is Nothing Then Continue For
                Select Case e.LocalName.ToLowerInvariant
                    Case "codesnippet"
                        Dim cs As New CodeSnippet
                        Dim h As XmlElement = Child(e, "Header")
                        If h IsNot Nothing Then
                            If Child(h, "Title") IsNot Nothing Then cs.Header.Title = Child(h, "Title").InnerText
                            If Child(h, "Author") IsNot Nothing Then cs.Header.Author = Child(h, "Author").InnerText
                            If Child(h, "Description") IsNot Nothing Then cs.Header.Description = Child(h, "Description").InnerText
                            If Child(h, "Shortcut") IsNot Nothing Then cs.Header.Shortcut = Child(h, "Shortcut").InnerText
                        End If
                        Dim sn As XmlElement = Child(e, "Snippet")
                        Dim code As XmlElement = If(sn IsNot Nothing, Child(sn, "Code"), Child(e, "Code"))
                        If code IsNot Nothing Then cs.Code.Code = code.InnerText
                        target.Add(cs)
                    Case "codesnippetmember"
                        Dim m As New CodeSnippetMember
                        m.Name = e.GetAttribute("Name")
                        Fill(e, m.SnippetsAndMembers)
                        target.Add(m)
                    Case Else
                        Fill(e, target)
                End Select
            Next
        End Sub

        ''' <summary>All snippets, folders flattened.</summary>
        Private Function AllSnippets() As List(Of CodeSnippet)
            Dim l As New List(Of CodeSnippet)
            Collect(Me, l)
            Return l
        End Function

        Private Shared Sub Collect(items As IList, l As List(Of CodeSnippet))
            For Each o As Object In items
                If TypeOf o Is CodeSnippet Then
                    l.Add(DirectCast(o, CodeSnippet))
                ElseIf TypeOf o Is CodeSnippetMember Then
                    Collect(DirectCast(o, CodeSnippetMember).SnippetsAndMembers, l)
                End If
            Next
        End Sub

        Private ReadOnly Property ProviderCount As Integer Implements ICodeCompletionProvider.Count
            Get
                Return AllSnippets.Count
            End Get
        End Property
        Public Function GetDisplayText(index As Integer) As String Implements ICodeCompletionProvider.GetDisplayText
            Return AllSnippets(index).Header.Title
        End Function
        Public Function GetInsertText(index As Integer) As String Implements ICodeCompletionProvider.GetInsertText
            Return AllSnippets(index).Code.Code
        End Function
        Public Function GetDescription(index As Integer) As String Implements ICodeCompletionProvider.GetDescription
            Return AllSnippets(index).Header.Description
        End Function
        Public Function GetImageIndex(index As Integer) As Integer Implements ICodeCompletionProvider.GetImageIndex
            Return -1
        End Function
        Public ReadOnly Property Images As ImageList Implements ICodeCompletionProvider.Images
            Get
                Return Nothing
            End Get
        End Property
    End Class

End Namespace
