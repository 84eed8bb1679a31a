' Stand-in for Visual Studio: the Visual Basic editor's selection over the open document's lines,
' with the editor's own typing behaviour. Lines and columns are 1-based.
Public Class EditorSelection
    ReadOnly Lines As List(Of String)
    Dim AnchorLine, AnchorCol As Integer
    Friend CaretLine, CaretCol As Integer

    ' A line that opens a block: modifiers (group 1), then the block's keyword (group 3).
    Shared ReadOnly Opener As New Regex("^((Public|Private|Friend|Protected|Shared|Partial|Overrides|Overridable|Overloads|Default|ReadOnly|WriteOnly)\s+)*(Class|Module|Sub|Function|Property|Get|Set)\b", RegexOptions.IgnoreCase)
    Shared ReadOnly Closer As New Regex("^End\s+(Class|Module|Sub|Function|Property|Get|Set)\b", RegexOptions.IgnoreCase)

    Public Sub New(lines As List(Of String), line As Integer)
        Me.Lines = lines
        MoveTo(line, 1, False)
    End Sub

    Sub MoveTo(line As Integer, col As Integer, extend As Boolean)
        CaretLine = line
        CaretCol = col
        If Not extend Then
            AnchorLine = line
            AnchorCol = col
        End If
    End Sub

    Function LineEnd(line As Integer) As Integer
        Return Lines(line - 1).Length + 1
    End Function

    ' Start line, start column, end line, end column.
    Function Span() As Integer()
        If AnchorLine < CaretLine OrElse (AnchorLine = CaretLine AndAlso AnchorCol <= CaretCol) Then
            Return {AnchorLine, AnchorCol, CaretLine, CaretCol}
        End If
        Return {CaretLine, CaretCol, AnchorLine, AnchorCol}
    End Function

    ' Position in the document's text, with lines joined by a CR LF.
    Function Offset(line As Integer, col As Integer) As Integer
        Dim result = col - 1
        For i = 0 To line - 2
            result += Lines(i).Length + 2
        Next
        Return result
    End Function

    Sub MoveToOffset(offset As Integer, extend As Boolean)
        Dim line = 1
        While offset > Lines(line - 1).Length
            offset -= Lines(line - 1).Length + 2
            line += 1
        End While
        MoveTo(line, offset + 1, extend)
    End Sub

    Public ReadOnly Property ActivePoint As VirtualPoint
        Get
            Return Proxy.Wrap(Of VirtualPoint)(New EditorPoint With {.Selection = Me})
        End Get
    End Property

    Public ReadOnly Property TopLine As Integer
        Get
            Return Span()(0)
        End Get
    End Property

    ''' <summary>
    ''' The selected text; setting it replaces the selection as if typed, caret after it.
    ''' </summary>
    Public Property Text As String
        Get
            Dim s = Span()
            Dim start = Offset(s(0), s(1))
            Return String.Join(vbCrLf, Lines).Substring(start, Offset(s(2), s(3)) - start)
        End Get
        Set(value As String)
            Dim parts = value.Replace(vbCrLf, vbLf).Split(ChrW(10))
            For i = 0 To parts.Length - 1
                If i > 0 Then NewLine(1)
                RemoveSelected()
                Lines(CaretLine - 1) = Lines(CaretLine - 1).Insert(CaretCol - 1, parts(i))
                MoveTo(CaretLine, CaretCol + parts(i).Length, False)
            Next
        End Set
    End Property

    Sub RemoveSelected()
        Dim s = Span()
        Lines(s(0) - 1) = Lines(s(0) - 1).Substring(0, s(1) - 1) & Lines(s(2) - 1).Substring(s(3) - 1)
        Lines.RemoveRange(s(0), s(2) - s(0))
        MoveTo(s(0), s(1), False)
    End Sub

    ''' <summary>
    ''' Plain text, ignoring case; forward from the selection's end or backwards from its start.
    ''' Selects the match; without one nothing moves.
    ''' </summary>
    Public Function FindText(Pattern As String, vsFindOptionsValue As Integer) As Boolean
        Dim s = Span()
        Dim all = String.Join(vbCrLf, Lines)
        Dim found As Integer
        If (vsFindOptionsValue And vsFindOptions.vsFindOptionsBackwards) <> 0 Then
            found = all.Substring(0, Offset(s(0), s(1))).LastIndexOf(Pattern, StringComparison.OrdinalIgnoreCase)
        Else
            found = all.IndexOf(Pattern, Offset(s(2), s(3)), StringComparison.OrdinalIgnoreCase)
        End If
        If found < 0 Then Return False
        MoveToOffset(found, False)
        MoveToOffset(found + Pattern.Length, True)
        Return True
    End Function

    Public Sub MoveToPoint(Point As TextPoint, Extend As Boolean)
        MoveTo(Point.Line, Point.LineCharOffset, Extend)
    End Sub

    Public Sub GotoLine(Line As Integer, [Select] As Boolean)
        MoveTo(Line, 1, False)
        If [Select] Then MoveTo(Line, LineEnd(Line), True)
    End Sub

    Public Sub StartOfLine(Format As vsStartOfLineOptions, Extend As Boolean)
        MoveTo(CaretLine, 1, Extend)
    End Sub

    Public Sub EndOfLine(Extend As Boolean)
        MoveTo(CaretLine, LineEnd(CaretLine), Extend)
    End Sub

    Public Sub Collapse()
        MoveTo(CaretLine, CaretCol, False)
    End Sub

    Public Sub LineUp(Extend As Boolean, Count As Integer)
        Dim line = Math.Max(CaretLine - Count, 1)
        MoveTo(line, Math.Min(CaretCol, LineEnd(line)), Extend)
    End Sub

    Public Sub SelectAll()
        MoveTo(1, 1, False)
        MoveTo(Lines.Count, LineEnd(Lines.Count), True)
    End Sub

    ''' <summary>
    ''' A line break; after a line that opens a Sub or a Property the editor adds the block's
    ''' ending lines and leaves the caret on its first, empty body line.
    ''' </summary>
    Public Sub NewLine(Count As Integer)
        For n = 1 To Count
            RemoveSelected()
            Dim line = Lines(CaretLine - 1)
            Dim head = line.Substring(0, CaretCol - 1)
            Dim opened = Opener.Match(head.Trim())
            Dim keyword = opened.Groups(3).Value.ToLower()
            Dim block As New List(Of String) From {""}
            If keyword = "sub" Then block.Add("End Sub")
            If keyword = "property" Then
                Dim modifiers = opened.Groups(1).Captures.Cast(Of Capture)().Select(Function(c) c.Value.Trim().ToLower())
                Dim type = Regex.Match(head, "\)\s*As\s+(.+)$", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
                block.Clear()
                If Not modifiers.Contains("writeonly") Then block.AddRange({"Get", "", "End Get"})
                If Not modifiers.Contains("readonly") Then block.AddRange({"Set(value As " & type & ")", "", "End Set"})
                block.Add("End Property")
            End If
            Dim body = block.IndexOf("")
            block(body) = line.Substring(CaretCol - 1)
            Lines(CaretLine - 1) = head
            Lines.InsertRange(CaretLine, block)
            MoveTo(CaretLine + 1 + body, 1, False)
        Next
    End Sub

    ''' <summary>
    ''' Indents the selected lines by block depth, four spaces a level.
    ''' </summary>
    Public Sub SmartFormat()
        Dim s = Span()
        Dim depth = 0
        For i = 1 To s(2)
            Dim code = Lines(i - 1).Trim()
            If Closer.IsMatch(code) Then depth = Math.Max(depth - 1, 0)
            If i >= s(0) Then Lines(i - 1) = If(code = "", "", New String(" "c, 4 * depth) & code)
            If Opener.IsMatch(code) Then depth += 1
        Next
    End Sub
End Class

''' <summary>
''' The selection's active point is live: it follows the caret. An edit point made from it stays put.
''' </summary>
Public Class EditorPoint
    Public Selection As EditorSelection
    Dim FixedLine, FixedCol As Integer

    Public ReadOnly Property Line As Integer
        Get
            Return If(Selection Is Nothing, FixedLine, Selection.CaretLine)
        End Get
    End Property

    Public ReadOnly Property LineCharOffset As Integer
        Get
            Return If(Selection Is Nothing, FixedCol, Selection.CaretCol)
        End Get
    End Property

    Public Function CreateEditPoint() As EditPoint
        Return Proxy.Wrap(Of EditPoint)(New EditorPoint With {.FixedLine = Line, .FixedCol = LineCharOffset})
    End Function

    ' There is no code model: no code element contains a point.
    Public ReadOnly Property CodeElement(Scope As vsCMElement) As CodeElement
        Get
            Return Nothing
        End Get
    End Property
End Class
