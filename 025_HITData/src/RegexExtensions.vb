Imports System.Text.RegularExpressions
Imports FentaVan.Extensions
''' <summary>
''' Dictionary mit benannten Werten erzeugen
''' </summary>
Public Module RegexExtensions
    ''' <summary>
    ''' Dictionary erzeugen
    ''' </summary>
    ''' <param name="regex">Regex-String</param>
    ''' <returns>Dictionary(Of String,String)</returns>
    Function RegexToDictionary(ByVal regex As String) As IDictionary(Of String, String)

        ' The pattern string is compiled on every call; an invalid pattern throws
        ' ArgumentException here.
        Return ToDictionary(New Regex(regex))

    End Function

    Function ToDictionary(ByVal regexString As Regex) As IDictionary(Of String, String)

        'Get the Group Names and Delete Default Numbering
        Dim groupNames As List(Of String) = regexString.GetGroupNames.ToList()
        ' GetGroupNames also lists numbered groups under their digits; dropping names equal to
        ' their own number leaves only named groups.
        groupNames.RemoveAll(Function(s As String) String.Equals(s, regexString.GroupNumberFromName(s).ToString()))
        'Initialize the output dictionary
        Dim regexDict As New Dictionary(Of String, String)
        'Create the Group Pattern Collection
        Dim groupCollection As MatchCollection = Regex.Matches(regexString.ToString(), "(\([^\)]+\))")
        ' Fill the Dictionary
        For Each groupMatch As Match In groupCollection
            Dim matchString As String = groupMatch.ToString()
            For Each gName As String In groupNames
                If matchString.Contains("(?<" & gName & ">") Then
                    ' Value is the text between the first '>' and the first ')' of the piece, e.g.
                    ' "(?<fck>\d{2})" gives "\d{2}".
                    Dim groupValue As String = matchString.Substring(matchString.IndexOf(">") + 1, matchString.IndexOf(")") - matchString.IndexOf(">") - 1).Trim
                    ' Add throws ArgumentException if the same name is found in more than one
                    ' parenthesized piece.
                    regexDict.Add(gName, groupValue)
                End If
            Next
        Next

        'Return
        Return regexDict

    End Function

End Module
