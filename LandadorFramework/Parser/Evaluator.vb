Imports System.Globalization

Namespace Parser

	''' <summary>
	''' Evaluates arithmetic text: + - * / with the usual precedence, parentheses, unary signs,
	''' numbers in the invariant culture (1234.5, 1E-05) and identifiers (letters, digits, '_' and
	''' '.', not starting with a digit) whose value the resolver gives. Any other text throws
	''' FormatException.
	''' </summary>
	Public Class Evaluator

		''' <summary>
		''' Each EvalDouble call creates a fresh Parse cursor over the text, so an Evaluator keeps
		''' no state between calls besides the resolver. Parse walks the grammar expr, term, factor,
		''' and each level calls the next for its operands, which gives * and / precedence over +
		''' and - and makes both left-associative. Every token read goes through accept or
		''' SkipSpaces, so whitespace may appear between any tokens.
		''' </summary>
		Private ReadOnly mResolver As Func(Of String, Object)

		Public Sub New(ByVal resolver As Func(Of String, Object))
			mResolver = resolver
		End Sub

		Public Function EvalDouble(ByVal expression As String) As Double
			Dim p As New Parse(expression, mResolver)
			Dim result As Double = p.Expr()
			p.SkipSpaces()
			' Expr stops at the first character it cannot use, so this check is what rejects
			' trailing text: in "1 2" Expr returns 1 and the remaining '2' fails.
			If Not p.AtEnd Then p.Fail("unexpected '" & p.Current & "'")
			Return result
		End Function

		''' <summary>Recursive descent over one expression.</summary>
		Private Class Parse

			Private ReadOnly mText As String
			Private ReadOnly mResolver As Func(Of String, Object)
			Private mPos As Integer

			Public Sub New(ByVal text As String, ByVal resolver As Func(Of String, Object))
				' Nothing is read as empty text, which then fails with "operand expected".
				mText = If(text, String.Empty)
				mResolver = resolver
			End Sub

			Public ReadOnly Property AtEnd As Boolean
				Get
					Return mPos >= mText.Length
				End Get
			End Property

			Public ReadOnly Property Current As Char
				Get
					Return mText(mPos)
				End Get
			End Property

			Public Sub SkipSpaces()
				While Not AtEnd AndAlso Char.IsWhiteSpace(Current)
					mPos += 1
				End While
			End Sub

			Public Sub Fail(ByVal message As String)
				' The reported position is 1-based.
				Throw New FormatException("Expression """ & mText & """, position " & (mPos + 1) & ": " & message)
			End Sub

			Private Function accept(ByVal c As Char) As Boolean
				SkipSpaces()
				If Not AtEnd AndAlso Current = c Then
					mPos += 1
					Return True
				End If
				Return False
			End Function

			' expr := term (('+' | '-') term)*
			Public Function Expr() As Double
				' The loop folds from left to right: "8-3-2" is (8-3)-2 = 3.
				Dim v As Double = term()
				Do
					If accept("+"c) Then
						v += term()
					ElseIf accept("-"c) Then
						v -= term()
					Else
						Return v
					End If
				Loop
			End Function

			' term := factor (('*' | '/') factor)*
			Private Function term() As Double
				Dim v As Double = factor()
				Do
					If accept("*"c) Then
						v *= factor()
					ElseIf accept("/"c) Then
						' Division follows Double rules, so dividing by zero gives an infinity or
						' NaN instead of an exception.
						v /= factor()
					Else
						Return v
					End If
				Loop
			End Function

			' factor := ('+' | '-') factor | '(' expr ')' | number | identifier
			Private Function factor() As Double
				' Signs recurse, so "--2" is 2 and "-(1+2)" is -3.
				If accept("-"c) Then Return -factor()
				If accept("+"c) Then Return factor()
				If accept("("c) Then
					Dim v As Double = Expr()
					If Not accept(")"c) Then Fail("')' expected")
					Return v
				End If
				SkipSpaces()
				If AtEnd Then Fail("operand expected")
				If Char.IsDigit(Current) OrElse Current = "."c Then Return number()
				If Char.IsLetter(Current) OrElse Current = "_"c Then Return identifier()
				' Fail always throws; the Return below only completes the function.
				Fail("unexpected '" & Current & "'")
				Return 0
			End Function

			Private Function number() As Double
				Dim start As Integer = mPos
				' Digits and dots are scanned greedily, so "1.2.3" is taken whole and then refused
				' by TryParse.
				While Not AtEnd AndAlso (Char.IsDigit(Current) OrElse Current = "."c)
					mPos += 1
				End While
				' The exponent is read only when e is followed by digits, with an optional sign
				' between. In "2e" only 2 is read, and EvalDouble then fails on the 'e'.
				If Not AtEnd AndAlso (Current = "e"c OrElse Current = "E"c) Then
					Dim e As Integer = mPos + 1
					If e < mText.Length AndAlso (mText(e) = "+"c OrElse mText(e) = "-"c) Then e += 1
					If e < mText.Length AndAlso Char.IsDigit(mText(e)) Then
						mPos = e
						While Not AtEnd AndAlso Char.IsDigit(Current)
							mPos += 1
						End While
					End If
				End If
				Dim s As String = mText.Substring(start, mPos - start)
				Dim v As Double
				' No leading sign is allowed here because factor has already taken it.
				If Not Double.TryParse(s, NumberStyles.AllowDecimalPoint Or NumberStyles.AllowExponent, CultureInfo.InvariantCulture, v) Then Fail("bad number '" & s & "'")
				Return v
			End Function

			Private Function identifier() As Double
				Dim start As Integer = mPos
				While Not AtEnd AndAlso (Char.IsLetterOrDigit(Current) OrElse Current = "_"c OrElse Current = "."c)
					mPos += 1
				End While
				Dim name As String = mText.Substring(start, mPos - start)
				' The value is converted with the invariant culture, so a string "1.5" becomes
				' 1.5. Exceptions from the resolver or from the conversion reach the caller
				' unchanged.
				Return Convert.ToDouble(mResolver(name), CultureInfo.InvariantCulture)
			End Function

		End Class

	End Class

End Namespace
