' Classifies hit elements by their type code, splitting the ZV, ZD, ZVX and ZDX families by
' whether the compound shear bracket count is zero. IsZv00 first reads the typed data of an
' IHit2Element and uses the shared regex on element.Type only when that data is absent. IsZvxx
' always parses the type string. Main-type comparisons ignore case in both paths.
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports HIT.Contract
Imports System.Runtime.InteropServices

Namespace Extensions
    Public Module HitElementExtensions
        ''' <summary>
        ''' The pattern is case-sensitive, so only upper-case codes match. Example: "HIT-HP
        ''' ZV-0100-20-100-30" gives Type "ZV", QS "01", CSB "00", Height "20", Length "100" and
        ''' ConcreteCover "30", so IsZv00 returns True for it.
        ''' </summary>
        Private m_hit2Regex As Regex = New Regex("^HIT-(?<JointWidth>HP|SP) (?<Type>MV|ZV|ZD|MVX|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<QSds>\d\d))?(?<HightOffset>-(OD|OU) ?\d*)?(-ES)?(-SK)?\z")

        ''' <summary>
        ''' Checks whether the given element is a ZV00, ZD00, ZVX0 or ZDX0-element.
        ''' </summary>
        ''' <param name="element"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function IsZv00(ByVal element As IHitElement) As Boolean

            ' Prefer the API-way
            If element IsNot Nothing AndAlso GetType(IHit2Element).IsAssignableFrom(element.[GetType]()) Then
                Dim hit2Element = CType(element, IHit2Element)
                ' If Data is Nothing, the method falls through to the regex path below.
                If hit2Element.Data IsNot Nothing Then
                    ' This path returns True only for one of the four main types with
                    ' CompoundShearBrackets equal to 0. Or evaluates all four comparisons.
                    Return (String.Equals(hit2Element.Data.MainType, "zv", StringComparison.InvariantCultureIgnoreCase) Or _
                            String.Equals(hit2Element.Data.MainType, "zd", StringComparison.InvariantCultureIgnoreCase) Or _
                            String.Equals(hit2Element.Data.MainType, "zvx", StringComparison.InvariantCultureIgnoreCase) Or _
                            String.Equals(hit2Element.Data.MainType, "zdx", StringComparison.InvariantCultureIgnoreCase)) _
                                 AndAlso hit2Element.Data.CompoundShearBrackets = 0
                End If

            End If

            ' Fallback
            Return m_hit2Regex.IsMatch(element.Type) AndAlso (String.Equals(m_hit2Regex.Match(element.Type).Groups("Type").Value, "zv", StringComparison.InvariantCultureIgnoreCase) Or _
                                                              String.Equals(m_hit2Regex.Match(element.Type).Groups("Type").Value, "zd", StringComparison.InvariantCultureIgnoreCase) Or _
                                                              String.Equals(m_hit2Regex.Match(element.Type).Groups("Type").Value, "zvx", StringComparison.InvariantCultureIgnoreCase) Or _
                                                              String.Equals(m_hit2Regex.Match(element.Type).Groups("Type").Value, "zdx", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                                                             Int32.Parse(m_hit2Regex.Match(element.Type).Groups("CSB").Value) = 0
        End Function


        ''' <summary>
        ''' This is the counterpart of IsZv00 for the same four types with a non-zero CSB group.
        ''' Example: "HIT-SP ZDX-0512-20-100-30" gives CSB "12", so this returns True.
        ''' </summary>
        <Extension()>
        Public Function IsZvxx(ByVal element As IHitElement) As Boolean
            ' AndAlso runs the Match calls and Int32.Parse only after IsMatch succeeds. After a
            ' match, the CSB group is always two digits, so the parse cannot fail.
            Return m_hit2Regex.IsMatch(element.Type) AndAlso (String.Equals(m_hit2Regex.Match(element.Type).Groups("Type").Value, "zv", StringComparison.InvariantCultureIgnoreCase) Or _
                                                                  String.Equals(m_hit2Regex.Match(element.Type).Groups("Type").Value, "zd", StringComparison.InvariantCultureIgnoreCase) Or _
                                                                  String.Equals(m_hit2Regex.Match(element.Type).Groups("Type").Value, "zvx", StringComparison.InvariantCultureIgnoreCase) Or _
                                                                  String.Equals(m_hit2Regex.Match(element.Type).Groups("Type").Value, "zdx", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                                                                 Int32.Parse(m_hit2Regex.Match(element.Type).Groups("CSB").Value) <> 0
        End Function

    End Module
End Namespace
