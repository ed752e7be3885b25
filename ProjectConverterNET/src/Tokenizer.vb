''' <summary>
''' Splits a command line into switch tokens and looks switches up by name. The constructor
''' normalizes the text and marks each hyphen that must not split a token (one inside a word or
''' inside quotes) with a tab placeholder. It then splits at the remaining hyphens and turns the
''' placeholders back into hyphens, so each stored token reads "-name value". Value, Values, Switch
''' and HelpRequested all search that array through Find or FindAll, which compare
''' case-insensitively by prefix and accept names written with "/", "-" or no prefix.
''' </summary>
Public Class Tokenizer

    ''' <summary>
    ''' Tokens in command-line order; a command line that starts with a switch leaves an empty entry
    ''' at index 0, and empty entries never match a search.
    ''' </summary>
    Private m_sTokens() As String


    'Constructor

    Public Sub New(ByVal sCommandLine As String)
        Dim i As Int32
        Dim sTemp As String
        Dim TokenSeparator As String
        Dim TokenDelimiter As String

        TokenSeparator = " "
        TokenDelimiter = "-"

        ' Tabs become spaces first so that a tab can serve as the placeholder for hyphens that are
        ' not delimiters.
        sTemp = sCommandLine.Replace(Chr(9), " ")
        ' Gives "@" a token of its own, e.g. "a@b" becomes "a -@b", which is later stored as the
        ' token "-@b".
        sTemp = sTemp.Replace("@", " -@")
        sTemp = sTemp.Trim(TokenSeparator.ToCharArray)

        'ensure all parameters are started with / or -
        sTemp = EnsureTokenPrefix(sTemp)

        'Split to tokens
        m_sTokens = sTemp.Split(TokenDelimiter.ToCharArray)

        'reconvert joker characters to - 
        For i = 0 To m_sTokens.Length - 1
            sTemp = m_sTokens(i)
            ' Empty pieces come from a leading hyphen or adjacent hyphens and stay empty, without
            ' a "-" prefix.
            If Not sTemp = "" Then
                sTemp = ReconvertTokenJoker(m_sTokens(i))
                m_sTokens(i) = "-" & sTemp.Trim(TokenSeparator.ToCharArray)
            End If
        Next
    End Sub

    'Replace character inside a string
    Private Function ReplaceChar(ByVal sInString As String, ByVal iPos As Int32, ByVal sChar As String) As String
        Dim sTemp As String

        sTemp = sInString
        ' A tab is only written over a "-", so a "/" inside a word or inside quotes is kept as is;
        ' only "-" splits tokens, so paths such as "a/b" survive.
        If sChar = Chr(9) Then
            If Not sInString.Chars(iPos) = "-" Then
                Return sTemp
            End If
        End If

        sTemp = sInString

        sTemp = sTemp.Remove(iPos, 1)
        sTemp = sTemp.Insert(iPos, sChar)
        Return sTemp

    End Function

    'Replace the token delimiter inside the command line arguments signed by "
    Private Function EnsureTokenPrefix(ByVal sCmdLine As String) As String
        Dim i As Int32
        Dim bInQuotes As Boolean
        Dim TokenChars As String
        Dim sTemp As String
        Const cQuotes As Char = Chr(34)
        Const C_esc As Char = Chr(&H5C)


        TokenChars = "-/""" 'token delimiters
        sTemp = sCmdLine

        i = sTemp.IndexOfAny(TokenChars.ToCharArray, 0)
        bInQuotes = False

        ' Stops before the last character, which keeps the Chars(i + 1) lookahead for doubled
        ' quotes inside the string.
        Do While (i >= 0 AndAlso i < sTemp.Length - 1)
            Select Case sTemp.Chars(i)

                Case cQuotes 'this is a quotes
                    ' A quote preceded by a backslash does not toggle the quoted state.
                    If i <> 0 AndAlso sTemp.Chars(i - 1) = C_esc Then
                        'the Quotes is located as a escape character quotes "\""
                        'just ignore it
                    ElseIf Not bInQuotes Then
                        bInQuotes = True
                    Else
                        ' Inside quotes, a doubled quote is a literal quote: skipping the second
                        ' one keeps the quoted section open.
                        If sTemp.Chars(i + 1) = cQuotes Then
                            i = i + 1
                        Else
                            bInQuotes = False
                        End If
                    End If

                Case "-", "/" 'this is a token delimiter - or /
                    If Not bInQuotes Then
                        ' A hyphen in the middle of a word is protected, e.g. "/out my-file"
                        ' becomes "-out my" + tab + "file", while the leading "/" (at index 0 or
                        ' after a space) becomes "-".
                        If i > 0 AndAlso sTemp.Chars(i - 1) <> " " Then
                            sTemp = ReplaceChar(sTemp, i, Chr(9))
                        Else
                            sTemp = ReplaceChar(sTemp, i, "-")
                        End If
                    Else
                        sTemp = ReplaceChar(sTemp, i, Chr(9))
                    End If

            End Select

            i = sTemp.IndexOfAny(TokenChars.ToCharArray, i + 1)
        Loop

        Return sTemp
    End Function

    Private Function ReconvertTokenJoker(ByVal sToken As String) As String
        Return sToken.Replace(Chr(9), "-")
    End Function


    'Reads one token content
    Default Public ReadOnly Property Value(ByVal sToken As String) As String
        Get
            Dim i As Int32
            Dim sTemp As String
            Dim TokenSeparator As String

            TokenSeparator = " "

            i = Find(sToken)
            If i < 0 Then
                Return ""
            End If

            ' Cuts off as many characters as the name passed in and trims spaces; quotes around
            ' the value are kept, e.g. for "-x "a-b"" Value("-x") returns the value with its
            ' quotes.
            sTemp = m_sTokens(i).Substring(sToken.Length)
            Return sTemp.Trim(TokenSeparator.ToCharArray)
        End Get
    End Property

    'Reads all contents of one token in array
    Public ReadOnly Property Values(ByVal sToken As String) As String()
        Get
            Dim i As Int32
            Dim bFind() As Boolean
            Dim index As Int32
            Dim sValues() As String
            Dim sTemp As String

            index = 0
            bFind = Me.FindAll(sToken)
            ReDim sValues(m_sTokens.Length)

            sTemp = " "
            For i = 0 To m_sTokens.Length - 1
                If bFind(i) Then
                    sValues(index) = m_sTokens(i).Substring(sToken.Length).Trim(sTemp.ToCharArray)
                    index = index + 1
                End If
            Next

            ReDim Preserve sValues(index - 1)
            Return sValues

        End Get
    End Property

    'Searches for a single token and returns its position
    Private Function Find(ByVal sToken As String) As Int32
        Dim i As Int32
        Dim sSearchToken As String

        ' This normalization is the same as in FindAll: "/out", "-out" and "out" all search for
        ' "-out".
        sSearchToken = sToken.ToLower
        If sSearchToken.StartsWith("/") Then
            sSearchToken = "-" & sSearchToken.Substring(1)
        ElseIf Not sSearchToken.StartsWith("-") Then
            sSearchToken = "-" & sSearchToken
        End If

        For i = 0 To m_sTokens.Length - 1
            ' Prefix match: "-o" also finds "-out", and the first matching token wins.
            If (m_sTokens(i).ToLower.StartsWith(sSearchToken)) Then
                Return i
            End If
        Next

        Return -1
    End Function

    'Searches for a single token and returns all positions
    Private Function FindAll(ByVal sToken As String) As Boolean()
        Dim i As Int32
        Dim bRC(m_sTokens.Length) As Boolean
        Dim sSearchToken As String


        sSearchToken = sToken.ToLower
        If sSearchToken.StartsWith("/") Then
            sSearchToken = "-" & sSearchToken.Substring(1)
        ElseIf Not sSearchToken.StartsWith("-") Then
            sSearchToken = "-" & sSearchToken
        End If

        For i = 0 To m_sTokens.Length - 1
            bRC(i) = m_sTokens(i).ToLower.StartsWith(sSearchToken)
        Next

        Return bRC
    End Function

    'Read-only Property - shows if token present
    Public ReadOnly Property [Switch](ByVal sToken As String) As Boolean
        Get
            Return (Find(sToken) >= 0)
        End Get
    End Property

    'Read-only
    Public ReadOnly Property HelpRequested() As Boolean
        Get
            ' Because matching is by prefix, "-help" or any other switch starting with "h" also
            ' counts as a help request.
            Return Find("-?") >= 0 OrElse Find("-h") >= 0
        End Get
    End Property

End Class
