' Stand-in for the outside Eval3 expression evaluator, which no package registry serves.
' Written from the library's callers alone: it parses a Visual Basic expression into a Command
' whose value is computed anew at each read. Names resolve, without regard to case unless asked,
' to public members of the environment objects in the order they were added, else to the
' functions of the Visual Basic runtime. Operators and conversions are the VB runtime's own.
Imports System.Globalization
Imports System.Reflection
Imports Microsoft.VisualBasic.CompilerServices

Public Enum eParserSyntax
    Vb
End Enum

Public Class Evaluator

    Private ReadOnly _environments As New List(Of Object)
    Private ReadOnly _caseSensitive As Boolean
    Private _tokens As List(Of String)
    Private _pos As Integer

    Private Shared ReadOnly RuntimeModules As Type() = {GetType(Strings), GetType(DateAndTime), GetType(Conversion),
        GetType(Information), GetType(Interaction), GetType(VBMath), GetType(Math)}
    Private Shared ReadOnly Casts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"CInt", "ToInteger"}, {"CLng", "ToLong"}, {"CShort", "ToShort"}, {"CByte", "ToByte"}, {"CDbl", "ToDouble"},
        {"CSng", "ToSingle"}, {"CDec", "ToDecimal"}, {"CStr", "ToString"}, {"CBool", "ToBoolean"}, {"CDate", "ToDate"}}

    ''' <summary>
    ''' The syntax argument is ignored in this stub, which only ever reads Visual Basic expressions,
    ''' while Eval3's evaluator uses it to choose between its C# and Visual Basic grammars.
    ''' </summary>
    Public Sub New(ByVal syntax As eParserSyntax, ByVal caseSensitive As Boolean)
        _caseSensitive = caseSensitive
    End Sub

    Public Sub AddEnvironmentFunctions(ByVal environment As Object)
        _environments.Add(environment)
    End Sub

    Public Shared Function ConvertToString(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return Conversions.ToString(value)
    End Function

    ''' <summary>Parses a whole expression; a syntax error throws ArgumentException.</summary>
    Public Function Parse(ByVal text As String) As eval3lib.opCode
        _tokens = Tokenize(text)
        _pos = 0
        Dim root As Func(Of Object) = ParseBinary(0)
        If _pos < _tokens.Count Then Throw New ArgumentException("Unexpected '" & _tokens(_pos) & "' in expression: " & text)
        Return New eval3lib.Command(root)
    End Function

    Private Shared Function Tokenize(ByVal text As String) As List(Of String)
        Dim result As New List(Of String)
        Dim i As Integer = 0
        While i < text.Length
            Dim c As Char = text(i)
            Dim start As Integer = i
            If Char.IsWhiteSpace(c) Then
                i += 1
                Continue While
            ElseIf c = """"c OrElse c = "'"c Then
                ' A quote is doubled inside a string of its own kind.
                i += 1
                While i < text.Length AndAlso Not (text(i) = c AndAlso Not (i + 1 < text.Length AndAlso text(i + 1) = c))
                    If text(i) = c Then i += 1
                    i += 1
                End While
                If i >= text.Length Then Throw New ArgumentException("Unterminated string in expression: " & text)
                i += 1
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < text.Length AndAlso Char.IsDigit(text(i + 1))) Then
                While i < text.Length AndAlso (Char.IsDigit(text(i)) OrElse text(i) = "."c)
                    i += 1
                End While
            ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                While i < text.Length AndAlso (Char.IsLetterOrDigit(text(i)) OrElse text(i) = "_"c)
                    i += 1
                End While
            ElseIf i + 1 < text.Length AndAlso (text.Substring(i, 2) = "<>" OrElse text.Substring(i, 2) = "<=" OrElse text.Substring(i, 2) = ">=") Then
                i += 2
            ElseIf "+-*/\^&=<>(),.".IndexOf(c) >= 0 Then
                i += 1
            Else
                Throw New ArgumentException("Unexpected character '" & c & "' in expression: " & text)
            End If
            result.Add(text.Substring(start, i - start))
        End While
        Return result
    End Function

    ' Binary operators by VB's precedence, lowest first.
    Private Shared ReadOnly Levels As String()() = {
        New String() {"XOR"}, New String() {"OR", "ORELSE"}, New String() {"AND", "ANDALSO"}, Nothing,
        New String() {"=", "<>", "<", ">", "<=", ">="}, New String() {"&"}, New String() {"+", "-"},
        New String() {"MOD"}, New String() {"\"}, New String() {"*", "/"}}

    Private Function Peek() As String
        If _pos < _tokens.Count Then Return _tokens(_pos).ToUpperInvariant()
        Return ""
    End Function

    Private Function Expect(ByVal token As String) As Boolean
        If Peek() <> token Then Throw New ArgumentException("'" & token & "' expected in expression.")
        _pos += 1
        Return True
    End Function

    Private Function ParseBinary(ByVal level As Integer) As Func(Of Object)
        If level = 3 Then
            ' Not binds below the comparisons.
            If Peek() = "NOT" Then
                _pos += 1
                Dim operand As Func(Of Object) = ParseBinary(3)
                Return Function() Operators.NotObject(operand())
            End If
            Return ParseBinary(4)
        End If
        If level >= Levels.Length Then Return ParseUnary()
        Dim left As Func(Of Object) = ParseBinary(level + 1)
        While Array.IndexOf(Levels(level), Peek()) >= 0
            Dim op As String = Peek()
            _pos += 1
            Dim l As Func(Of Object) = left
            Dim r As Func(Of Object) = ParseBinary(level + 1)
            left = Combine(op, l, r)
        End While
        Return left
    End Function

    Private Shared Function Combine(ByVal op As String, ByVal l As Func(Of Object), ByVal r As Func(Of Object)) As Func(Of Object)
        Select Case op
            Case "XOR" : Return Function() Operators.XorObject(l(), r())
            Case "OR" : Return Function() Operators.OrObject(l(), r())
            Case "ORELSE" : Return Function() Conversions.ToBoolean(l()) OrElse Conversions.ToBoolean(r())
            Case "AND" : Return Function() Operators.AndObject(l(), r())
            Case "ANDALSO" : Return Function() Conversions.ToBoolean(l()) AndAlso Conversions.ToBoolean(r())
            Case "=" : Return Function() Operators.CompareObjectEqual(l(), r(), False)
            Case "<>" : Return Function() Operators.CompareObjectNotEqual(l(), r(), False)
            Case "<" : Return Function() Operators.CompareObjectLess(l(), r(), False)
            Case ">" : Return Function() Operators.CompareObjectGreater(l(), r(), False)
            Case "<=" : Return Function() Operators.CompareObjectLessEqual(l(), r(), False)
            Case ">=" : Return Function() Operators.CompareObjectGreaterEqual(l(), r(), False)
            Case "&" : Return Function() Operators.ConcatenateObject(l(), r())
            Case "+" : Return Function() Operators.AddObject(l(), r())
            Case "-" : Return Function() Operators.SubtractObject(l(), r())
            Case "MOD" : Return Function() Operators.ModObject(l(), r())
            Case "\" : Return Function() Operators.IntDivideObject(l(), r())
            Case "*" : Return Function() Operators.MultiplyObject(l(), r())
            Case Else : Return Function() Operators.DivideObject(l(), r())
        End Select
    End Function

    Private Function ParseUnary() As Func(Of Object)
        If Peek() = "-" Then
            _pos += 1
            Dim operand As Func(Of Object) = ParseUnary()
            Return Function() Operators.NegateObject(operand())
        ElseIf Peek() = "+" Then
            _pos += 1
            Return ParseUnary()
        End If
        Return ParsePower()
    End Function

    Private Function ParsePower() As Func(Of Object)
        Dim left As Func(Of Object) = ParsePrimary()
        While Peek() = "^"
            _pos += 1
            Dim l As Func(Of Object) = left
            Dim r As Func(Of Object) = ParsePrimary()
            left = Function() Operators.ExponentObject(l(), r())
        End While
        Return left
    End Function

    Private Function ParsePrimary() As Func(Of Object)
        If _pos >= _tokens.Count Then Throw New ArgumentException("Unexpected end of expression.")
        Dim token As String = _tokens(_pos)
        _pos += 1
        Dim result As Func(Of Object)
        If token = "(" Then
            result = ParseBinary(0)
            Expect(")")
        ElseIf token(0) = """"c OrElse token(0) = "'"c Then
            Dim text As String = token.Substring(1, token.Length - 2).Replace(token(0) & token(0), token(0))
            result = Function() text
        ElseIf Char.IsDigit(token(0)) OrElse token(0) = "."c Then
            Dim number As Object
            If token.Contains(".") Then
                number = Double.Parse(token, CultureInfo.InvariantCulture)
            ElseIf Long.Parse(token, CultureInfo.InvariantCulture) > Integer.MaxValue Then
                number = Long.Parse(token, CultureInfo.InvariantCulture)
            Else
                number = Integer.Parse(token, CultureInfo.InvariantCulture)
            End If
            result = Function() number
        ElseIf Char.IsLetter(token(0)) OrElse token(0) = "_"c Then
            Select Case token.ToUpperInvariant()
                Case "TRUE" : result = Function() True
                Case "FALSE" : result = Function() False
                Case "NOTHING" : result = Function() Nothing
                Case Else
                    Dim args As Func(Of Object)() = ParseArguments()
                    result = Function() CallName(token, Evaluate(args))
            End Select
        Else
            Throw New ArgumentException("Unexpected '" & token & "' in expression.")
        End If
        ' Members of a value: Now.Year, Field("Name").Trim
        While Peek() = "."
            _pos += 1
            Dim member As String = _tokens(_pos)
            _pos += 1
            Dim target As Func(Of Object) = result
            Dim args As Func(Of Object)() = ParseArguments()
            result = Function() Invoke(target(), Nothing, member, Evaluate(args))
        End While
        Return result
    End Function

    Private Function ParseArguments() As Func(Of Object)()
        Dim args As New List(Of Func(Of Object))
        If Peek() = "(" Then
            _pos += 1
            If Peek() <> ")" Then
                args.Add(ParseBinary(0))
                While Peek() = ","
                    _pos += 1
                    args.Add(ParseBinary(0))
                End While
            End If
            Expect(")")
        End If
        Return args.ToArray()
    End Function

    Private Shared Function Evaluate(ByVal args As Func(Of Object)()) As Object()
        Return Array.ConvertAll(args, Function(a) a())
    End Function

    ''' <summary>Whether a member can be called with that many arguments, so that a property
    ''' such as a rule's Format does not hide the runtime's Format(value, style).</summary>
    Private Shared Function Takes(ByVal member As MemberInfo, ByVal count As Integer) As Boolean
        Dim parameters As ParameterInfo()
        If TypeOf member Is MethodInfo Then
            parameters = CType(member, MethodInfo).GetParameters()
        ElseIf TypeOf member Is PropertyInfo Then
            parameters = CType(member, PropertyInfo).GetIndexParameters()
        Else
            Return count = 0
        End If
        If parameters.Length > 0 AndAlso parameters(parameters.Length - 1).IsDefined(GetType(ParamArrayAttribute), False) Then Return True
        Return count <= parameters.Length AndAlso count >= parameters.Count(Function(p) Not p.IsOptional)
    End Function

    ''' <summary>Calls a member as a reflection-calling evaluator does: what the member throws
    ''' reaches the caller inside a TargetInvocationException.</summary>
    Private Shared Function Invoke(ByVal target As Object, ByVal type As Type, ByVal name As String, ByVal args As Object()) As Object
        Try
            Return NewLateBinding.LateGet(target, type, name, args, Nothing, Nothing, Nothing)
        Catch ex As Exception When Not TypeOf ex Is TargetInvocationException
            Throw New TargetInvocationException(ex)
        End Try
    End Function

    Private Function CallName(ByVal name As String, ByVal args As Object()) As Object
        Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.FlattenHierarchy
        If Not _caseSensitive Then flags = flags Or BindingFlags.IgnoreCase
        For Each environment As Object In _environments
            Dim members As MemberInfo() = Array.FindAll(environment.GetType().GetMember(name, MemberTypes.Method Or MemberTypes.Property Or MemberTypes.Field, flags),
                                                        Function(m) Takes(m, args.Length))
            If members.Length > 0 Then
                Return Invoke(environment, Nothing, members(0).Name, args)
            End If
        Next
        If Casts.ContainsKey(name) Then
            Return Invoke(Nothing, GetType(Conversions), Casts(name), args)
        End If
        For Each runtime As Type In RuntimeModules
            Dim members As MemberInfo() = runtime.GetMember(name, MemberTypes.Method Or MemberTypes.Property, BindingFlags.Public Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            If members.Length > 0 Then
                Return Invoke(Nothing, runtime, members(0).Name, args)
            End If
        Next
        Throw New ArgumentException("Unknown name in expression: " & name)
    End Function

End Class

Namespace eval3lib

    ''' <summary>A parsed expression; value is computed anew at each read.</summary>
    Public MustInherit Class opCode
        Public MustOverride ReadOnly Property value() As Object
    End Class

    Public Class Command
        Inherits opCode

        Private ReadOnly _compute As Func(Of Object)

        Friend Sub New(ByVal compute As Func(Of Object))
            _compute = compute
        End Sub

        Public Overrides ReadOnly Property value() As Object
            Get
                Return _compute()
            End Get
        End Property
    End Class

End Namespace
