Public Class clsStringUtil

    ''' <summary>
    ''' Entfernt das leading und trailing "{" und "}" Klammerzeichnen
    ''' </summary>
    ''' <param name="id">Id</param>
    Public Shared Function RemoveBraces(byval id as String) as String
        Dim res as string = id
        If (res <> "") Then
            ' Each brace is removed on its own, so "{abc" gives "abc" and "{}" gives an empty
            ' string.
            If (Left(res,1) = "{") Then res = mid(res,2)
            if (Right(res,1) = "}") Then
                res = Left(res,res.Length - 1)
            end If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Fügt ein leading und trailing "{" und "}" hinzu, falls nicht vorhanden
    ''' </summary>
    ''' <param name="id">ID</param>
    Public Shared Function AddBraces(ByVal id As String) As String
        Dim res As String = id
        ' Each side is checked separately, so "abc}" gets only the opening brace; an empty or
        ' Nothing id gives "{}".
        If (Left(res, 1) <> "{") Then
            res = "{" & res
        End If
        If (Right(res, 1) <> "}") Then
            res = res & "}"
        End If
        Return res
    End Function

    ''' <summary>
    ''' Liest ein String vom Anfang von TXT und gibt den Anfangsstring bis zum
    ''' TrennString lsign zurück. Die Kürzung wird verkürzt um den Anfangsstring.
    ''' </summary>
    ''' <param name="a">Text</param>
    ''' <param name="lsign">Trennsting</param>
    Public Shared Function NextString(ByRef a as String, byval lsign as String) as String
        Dim dummy as string = ""
        return NextString(a, lsign, dummy, false)
    End Function

    ''' <summary>
    ''' Liest ein String vom Anfang von TXT und gibt den Anfangsstring bis zum
    ''' TrennString lsign zurück. Die Kürzung wird verkürzt um den Anfangsstring.
    ''' </summary>
    ''' <param name="a">Text</param>
    ''' <param name="lsign">Trennsting</param>
    ''' <param name="endsign">liefert den Trennstring zurück. Dieser kann benutzt werden,
    ''' um zu prüfen, warum die Funktion das Ende erreicht hat.</param>
    ''' <param name="trimflag">liefert einen gekürzten String. Fall <c>true</c> wird der zurückgegebene Textteil mit <see cref="Trim"/> gekürzt</param>
    Public Shared Function NextString(ByRef a as String, Optional byval lsign as String = "", Optional byRef endsign as String = "", Optional byVal trimflag as Boolean = False) as String
        Dim lastblank as Integer
        Dim b as String
        Dim rest as Integer
        Dim usedsign As String
        ' An empty separator falls back to a comma.
        If (lsign = "") Then
            usedsign = ","
        Else
            usedsign = lsign
        End If
        ' InStr is 1-based; e.g. a = "x, y" with "," finds position 2, returns "x" and leaves a =
        ' " y".
        lastblank = InStr(a, usedsign)
        If lastblank > 0 Then
            b = Left(a, lastblank - 1)
            ' rest counts the characters after the separator; it is zero when the separator ends
            ' the text, which leaves a empty.
            rest = Len(a) - lastblank - Len(usedsign) + 1
            If (rest > 0) Then
                a = Right(a, rest)
            Else
                a = ""
            End If
            endsign = usedsign
        Else
            ' Without a separator the whole text is returned, a is emptied and endsign is "", so
            ' callers can tell the last piece from a separated one.
            b = a
            a = ""
            endsign = ""
        End If
        If trimflag Then
            b = Trim(b)
        End If
        Return b
    End Function

    ''' <summary>
    ''' Entfernt den Txt sign vom String
    ''' </summary>
    ''' <param name="txt">Text</param>
    ''' <param name="sign">sign</param>
    ''' <returns>bereinigter string</returns>
    Public Shared Function NextString(ByRef txt as String, ByVal sign as String, Byval reverse as Boolean) as String
        Dim idx as Integer
        Dim b as String = ""
        ' reverse splits at the last occurrence and returns the part after it, keeping the front
        ' in txt; e.g. "a.b.c" with "." returns "c" and leaves "a.b".
        if (reverse) then
            idx = txt.LastIndexOf(sign)
            If (idx >= 0) Then
                b = txt.Substring(idx + sign.Length)
                txt = txt.Substring(0, idx)
            Else
                b = txt
                txt = ""
            End If
        Else
            idx = txt.IndexOf(sign)
            ' An empty sign matches at index 0, so forward mode returns "" and only trims txt.
            If (idx >= 0) Then
                b = txt.Substring(0, idx)
                txt = txt.Substring(idx + sign.Length)
            Else
                b = txt
                txt = ""
            End If
        End If
        ' Unlike the other overloads, both the returned piece and the remainder are always
        ' trimmed.
        txt = txt.Trim
        Return b.Trim
    End Function

    ''' <summary>
    ''' Füllen des Strings text mit %s als Platzhalter wird der erste Wert aus
    ''' fuelltext verwendet. Steht "|" in dem Fuelltext, so wird spätestens ab
    ''' hier der Akt. Wert bis zum Trennzeichen verwendet.
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="fuelltext">Füllterxt</param>
    ''' <returns>aufgefüllter String</returns>
    Public Shared Function FillString(ByVal text As String, ByVal fuelltext As String) As String
        Dim blankpos, fullblank, dh As Short
        Dim result, restfill As String
        ' Each %s takes the next "|"-separated piece of fuelltext; e.g. "%s of %s" with "3|7"
        ' gives "3 of 7". Once the pieces run out, remaining placeholders become empty.
        blankpos = CType(InStr(text, "%s"), Short)
        If blankpos > 0 Then
            result = ""
            restfill = fuelltext
            fullblank = 1
            While (blankpos > 0)
                result = result & Mid(text, fullblank, blankpos - fullblank)
                fullblank = CType(blankpos + 2, Short)
                dh = CType(InStr(restfill, "|"), Short)
                ' Without a further "|", the rest of fuelltext is the last piece.
                If dh <= 0 Then dh = CType(Len(restfill) + 1, Short)
                result = result & Left(restfill, dh - 1)
                restfill = Mid(restfill, dh + 1)
                blankpos = CType(InStr(CInt(fullblank), text, "%s"), Short)
            End While
            result = result & Mid(text, fullblank)
        Else
            result = text
        End If
        Return result
    End Function

    ''' <summary>
    ''' Erstellt einen Hexastring formatiert
    ''' </summary>
    ''' <param name="number">Nummer</param>
    ''' <param name="formatstr">Format (z.B. 000000 das n-malig bei führenden Nummern vor den Wert ausgegeben)</param>
    ''' <returns>Zahl in Hexadezimal</returns>
    Public Shared Function FormatHexString(ByVal number As Long, ByVal formatstr As String) As String
        Dim tlen As Short
        Dim rnewtext As String
        tlen = CType(Len(formatstr), Short)
        rnewtext = Hex(number)
        ' Padding takes leading characters of formatstr, so its length sets the minimum width;
        ' e.g. 255 with "0000" gives "00FF". Longer hex results are not cut.
        If Len(rnewtext) < tlen Then rnewtext = Left(formatstr, tlen - Len(rnewtext)) & rnewtext
        Return rnewtext
    End Function

    ''' <summary>
    ''' Formatiert einen String. Es wird \n durch cr/lf ersetzt
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <returns>formatierter String</returns>
    Public Shared Function FormatString(ByVal text As String) As String
        Return ResolveString(text, "\n", ControlChars.CrLf)
    End Function

    Public Shared Function ResolveString(ByVal text As String, ByVal oldstr As String, ByVal NewStr As String) As String
        Dim fpos As Integer
        fpos = 1
        Dim lpos As Integer
        Do
            lpos = InStr(fpos, text, oldstr)
            If lpos > 0 Then
                text = Left(text, lpos - 1) & NewStr & Mid(text, lpos + Len(oldstr))
                ' Searching resumes after the inserted text, so a replacement that contains oldstr
                ' is not replaced again.
                fpos = lpos + Len(NewStr)
            End If
        Loop While lpos > 0
        Return text
    End Function

    ''' <summary>
    ''' Formatiert einen Html-Ausgabestring
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <returns>Bereinigten Text</returns>
    Public Shared Function AnsiToHtml(ByVal text As String) As String
        Dim i, a As Integer
        ' The ampersand is escaped first so the entities added after it are not escaped twice.
        text = Replace(text, "&", "&amp;")
        text = Replace(text, Chr(34), "&quot;")
        text = Replace(text, "<", "&lt;")
        text = Replace(text, ">", "&gt;")
        i = 1
        While i <= Len(text)
            a = Asc(Mid(text, i, 1))
            ' Asc and Chr use the system ANSI code page, so the numbers in these entities are code
            ' page values; control characters become spaces.
            If a > 127 Then
                text = Replace(text, Chr(a), "&#" & Trim(Str(a)) & ";")
            ElseIf a < 32 Then
                text = Replace(text, Chr(a), " ")
            End If
            i += 1
        End While
        Return text
    End Function

End Class
