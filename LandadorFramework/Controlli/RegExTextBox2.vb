Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Landador.RegularExpressions

Namespace Controlli

    ''' <summary>
    ''' A TextBox whose text is valid when it matches Pattern. RegExType loads a predefined pattern
    ''' (RegExp.Patterns); Float also wants a number within MinValue..MaxValue, strings in the
    ''' current culture or the invariant one. RegExMsgType chooses the error message.
    ''' </summary>
    Public Class RegExTextBox2
        Inherits TextBox

        Private mPattern As String = String.Empty
        Private mRegExType As RegExp.Patterns = RegExp.Patterns.Undefined
        Private mMinValue As String = String.Empty
        Private mMaxValue As String = String.Empty

        <DefaultValue("")>
        Public Property Pattern As String
            Get
                Return mPattern
            End Get
            Set(ByVal value As String)
                ' A null pattern is stored as an empty string, and IsValid then skips the regex
                ' test, so any text passes that step.
                mPattern = If(value, String.Empty)
            End Set
        End Property

        <DefaultValue(GetType(RegExp.Patterns), "Undefined")>
        Public Property RegExType As RegExp.Patterns
            Get
                Return mRegExType
            End Get
            Set(ByVal value As RegExp.Patterns)
                mRegExType = value
                ' Undefined leaves Pattern as it is; any other type overwrites it. A Pattern set
                ' before RegExType is therefore lost, and one set after it wins.
                If value <> RegExp.Patterns.Undefined Then mPattern = RegExp.GetPattern(value)
            End Set
        End Property

        <DefaultValue(GetType(RegExp.Patterns), "Undefined")>
        Public Property RegExMsgType As RegExp.Patterns = RegExp.Patterns.Undefined

        <DefaultValue("")>
        Public Property MinValue As String
            Get
                Return mMinValue
            End Get
            Set(ByVal value As String)
                mMinValue = If(value, String.Empty)
            End Set
        End Property

        <DefaultValue("")>
        Public Property MaxValue As String
            Get
                Return mMaxValue
            End Get
            Set(ByVal value As String)
                mMaxValue = If(value, String.Empty)
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property IsValid As Boolean
            Get
                ' Regex.IsMatch finds a match anywhere in Text unless the pattern anchors itself
                ' with ^ and $.
                If mPattern.Length > 0 AndAlso Not Regex.IsMatch(Text, mPattern) Then Return False
                ' Only RegExType Float adds the range test, not RegExMsgType. With MinValue "0"
                ' and MaxValue "10", the text "11" fails here because 11 > 10.
                If mRegExType = RegExp.Patterns.Float Then Return isInRange()
                Return True
            End Get
        End Property

        Public Function GetErrorMessage() As String
            ' A single bound is enough for the range message; MinValue "1" with an empty MaxValue
            ' still gets it.
            If RegExMsgType = RegExp.Patterns.Float AndAlso (mMinValue.Length > 0 OrElse mMaxValue.Length > 0) Then
                Return RegExp.GetRangeMessage(mMinValue, mMaxValue)
            End If
            Return RegExp.GetMessage(RegExMsgType)
        End Function

        Private Function isInRange() As Boolean
            Dim v, bound As Double
            ' Text is read only in the current culture. Text that does not parse counts as out of
            ' range.
            If Not Double.TryParse(Text, NumberStyles.Float, CultureInfo.CurrentCulture, v) Then Return False
            ' A bound that parses in none of the cultures is skipped rather than failing the
            ' check. The same variable holds each bound in turn.
            If mMinValue.Length > 0 AndAlso parseBound(mMinValue, bound) AndAlso v < bound Then Return False
            If mMaxValue.Length > 0 AndAlso parseBound(mMaxValue, bound) AndAlso v > bound Then Return False
            Return True
        End Function

        ''' <summary>
        ''' The callers write bounds in the invariant, the current or the UI culture.
        ''' </summary>
        Private Shared Function parseBound(ByVal s As String, ByRef value As Double) As Boolean
            For Each c As CultureInfo In {CultureInfo.InvariantCulture, CultureInfo.CurrentCulture, CultureInfo.CurrentUICulture}
                ' The first culture that parses the string wins, invariant first. So "1.500" is
                ' taken as 1.5 even where the current culture reads it as 1500. "1,5" fails the
                ' invariant culture, because NumberStyles.Float allows no thousands separator, and
                ' then goes to the current culture.
                If Not c.IsNeutralCulture AndAlso Double.TryParse(s, NumberStyles.Float, c, value) Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
