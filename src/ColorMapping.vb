' Holds one serializable rule that pairs a comparison kind and a match string with a color, plus
' flags for which parts of a shape the color targets. No comparison is carried out in this class,
' and the attributes supply property-grid labels and help text.
Imports System.ComponentModel

' Color mapping definition for dynamic value-to-color binding
<Serializable> Public Class ColorMapping
    Public Enum MatchTypeEnum
        Text          ' Exact string match: value = "Running"
        Numeric       ' Number equality: value = 100
        Bool          ' Boolean: value = true or 1
        Range         ' Numeric range: 0-50, >100, <=10
    End Enum

    <DisplayName("Match Type"), Description("How to compare the value")>
    Public Property MatchType As MatchTypeEnum = MatchTypeEnum.Text

    <DisplayName("Match Value"), Description("Value to match (or range like '0-50', '>100' for Range type)")>
    Public Property MatchValue As String = ""

    <DisplayName("Color"), Description("Color to use when matched")>
    Public Property Color As Color = System.Drawing.Color.Gray

    <DisplayName("Case Sensitive"), Description("Case sensitive text matching (Text mode only)")>
    Public Property CaseSensitive As Boolean = False

    ''' <summary>
    ''' Defaults send the matched color to fill and border but not to text.
    ''' </summary>
    Public Property ApplyToFill As Boolean = True
    Public Property ApplyToBorder As Boolean = True
    Public Property ApplyToText As Boolean = False

    ''' <summary>
    ''' Used as the list caption; for example, a rule with MatchValue "Running" and the default
    ''' color reads Text: 'Running' → Gray.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"{MatchType}: '{MatchValue}' → {Color.Name}"
    End Function

End Class
