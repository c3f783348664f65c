Imports System.Text

Module Program

    'Tekst do zaszyfrowania
    Dim hiddenText As String
    'Zaszyfrowany tekst
    Dim textAfterEncription As String

    'Odszyfrowany Tekst
    Dim textAfterDecription As String

    'Tabela tworzona według algorytmu klucza
    Friend composedTable As New List(Of String)

    'Tabela podstawowa 
    Dim startTable As New List(Of String) From {"A", "B", "C", "D", "E", "F", "G", "H", "I", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}

    Sub Main(args As String())

        'Decyzja: szyfrować czy odszyfrowywać
        Dim decision As String

        Console.WriteLine("Co chesz zrobić? Wpisz cyfrę zadania." + vbNewLine + "1.Zaszyfruj tekst." + vbNewLine + "2.Odszyfruj tekst.")

        'Dopóki użytkownik nie wybierze odpowiedniej cyfry
        Do
            decision = Console.ReadLine()
            If (decision = "1" Or decision = "2") Then
                Exit Do
            End If
            Console.WriteLine("możesz wybrać tylko cyfrę 1 lub 2.")
        Loop


        If decision = "1" Then

            'Wczytywanie tekstu i formatowanie
            Console.Write("Wprowadź tekst do ukrycia: ")
            'wczytanie tekstu
            hiddenText = formatText(textFromConsole, False)
            'wyświetlanie sformatowanego tekstu
            displayFormatedText(hiddenText)

            'Wczytywanie hasła i formatowanie po wczytaniu 
            Console.Write("Wprowadź hasło: ")
            Dim password As String = Console.ReadLine()
            password = formatText(password, True)
            password = formatKey(password)
            Console.Write("Twoje hasło po formatowaniu: " + password + vbNewLine)

            'Generowanie tabeli
            Console.Write(vbNewLine + "Tabela szyfrująca:" + vbNewLine)
            composedTable = generatePlayFairTable(password)
            displayTable()

            'Szyfrowanie id wyświetlenie sformatowanego tekstu
            Console.Write(vbNewLine + "Tekst zaszyfrowany:" + vbNewLine)
            textAfterEncription = encryptText(hiddenText, composedTable, True)
            displayFormatedText(textAfterEncription)

        Else

            'Wczytywanie tekstu i formatowanie
            Console.Write("Wprowadź zaszyfrowany tekst: ")
            ' Ciphertext from this tool has even length and never two equal letters in a pair, so
            ' this padding leaves it unchanged.
            hiddenText = formatText(textFromConsole, False)

            'Wczytywanie hasła i formatowanie po wczytaniu 
            Console.Write("Wprowadź hasło: ")
            Dim password As String = Console.ReadLine()
            password = formatText(password, True)
            password = formatKey(password)
            Console.Write("Twoje hasło po formatowaniu: " + password + vbNewLine)

            'Generowanie tabeli
            Console.Write(vbNewLine + "Tabela szyfrująca:" + vbNewLine)
            composedTable = generatePlayFairTable(password)
            displayTable()

            'Odszyfrowywanie  i wyświetlenie sformatowanego tekstu
            Console.Write(vbNewLine + "Tekst odszyfrowany:" + vbNewLine)
            textAfterDecription = encryptText(hiddenText, composedTable, False)
            displayFormatedText(textAfterDecription)

        End If

        ' This waits for Enter so the console window stays open to show the result.
        Console.ReadLine()
    End Sub

    ''' <summary>
    ''' Metoda wczytująca tekst z konsoli
    ''' </summary>
    ''' <returns>Tekst wpisany w konsoli</returns>
    Private Function textFromConsole() As String
        Dim buffer As New StringBuilder()

        While True
            ' The key is read without echo and echoed by hand, so that Backspace can both shorten
            ' the buffer and erase the character on screen.
            Dim inputKey = Console.ReadKey(True)
            Select Case inputKey.Key
                Case ConsoleKey.Backspace
                    If buffer.Length > 0 Then
                        buffer.Remove(buffer.Length - 1, 1)
                        ' Backspace, space, backspace overwrites the last echoed character and
                        ' leaves the cursor in its place.
                        Console.Write(vbBack + " " + vbBack)
                    End If
                Case ConsoleKey.Enter
                    Console.WriteLine()
                    Exit While
                Case Else
                    buffer.Append(inputKey.KeyChar)
                    Console.Write(inputKey.KeyChar)
            End Select
        End While

        Return buffer.ToString()
    End Function

    ''' <summary>
    ''' Metoda formatująca tekst, zamieniająca duże litery i podmieniająca błędne znaki diaktryczne
    ''' </summary>
    ''' <param name="text">Tekst do sformatowania</param>
    ''' <returns>Sformatowany tekst</returns>
    Friend Function formatText(text As String, isKey As Boolean) As String
        'Zamiana na duże litery 
        Dim newText As String = text.Trim.ToUpper()
        'Zamiana Znaków Diakrytycznych
        newText = newText.Replace(" ", "")
        newText = newText.Replace(",", "")
        newText = newText.Replace("!", "")
        newText = newText.Replace("?", "")
        ' These replacements run after ToUpper, so only the uppercase Polish forms need mapping.
        ' Any other character that the table does not hold is dropped after them.
        newText = newText.Replace("Ą", "A")
        newText = newText.Replace("Ę", "E")
        newText = newText.Replace("Ó", "O")
        newText = newText.Replace("Ś", "S")
        newText = newText.Replace("Ł", "L")
        newText = newText.Replace("Ż", "Z")
        newText = newText.Replace("Ź", "Z")
        newText = newText.Replace("Ć", "C")
        newText = newText.Replace("Ń", "N")
        newText = newText.Replace("J", "I")
        newText = String.Concat(newText.Where(Function(c) startTable.Contains(c)))

        ' Padding runs only for the message, never for the key. The Do loop restarts the scan
        ' after every insertion, so pairs are re-counted from the start. Example: "BALLOON" splits
        ' as BA LL, so X goes between the Ls, giving "BALXLOON".
        If Not isKey Then
            'Dla każdego i-tego elementu tekstu
            Do
                For i As Integer = 0 To newText.Length - 1
                    'Sprawdzanie czy element jest nieparzysty
                    If (i + 1) Mod 2 <> 0 Then
                        'Sprawdzanie, czy nie jest to ostatni element 
                        If i <> newText.Length - 1 Then
                            'Sprawdzanie, czy i-ty jest taki sam jak i-ty + 1
                            If newText(i) = newText(i + 1) Then
                                'Podmiana w zależności od tego jaki jest element
                                Select Case newText(i)
                                    ' A doubled X is split with Y instead, since splitting it with
                                    ' X would make the same pair again.
                                    Case "X"c
                                        newText = newText.Insert(i + 1, "Y")
                                        Continue Do
                                    Case Else
                                        newText = newText.Insert(i + 1, "X")
                                        Continue Do
                                End Select
                            End If
                        Else
                            ' An odd-length text gets a final X, or Y after an X as for a doubled
                            ' X. The For bound was fixed before the insert, so the loop ends right
                            ' after it.
                            newText = newText.Insert(i + 1, If(newText(i) = "X"c, "Y", "X"))
                        End If
                    End If

                Next
                Exit Do
            Loop
        End If

        Return newText
    End Function

    ''' <summary>
    ''' Metoda formatująca klucz
    ''' </summary>
    ''' <param name="key">klucz do sformatowania</param>
    ''' <returns>Sformatowany klucz</returns>
    Friend Function formatKey(key As String) As String
        'nowy tekst
        Dim newKey As String = ""
        'Dla każdego i-tego elementu
        For i As Integer = 0 To key.Length - 1
            'Sprawdzanie czy zwykły element jest już w nowym tekście i jeśli nie jest dodawane
            If Not newKey.Contains(key(i)) Then
                ' Only the first occurrence of each letter is kept, so the table gets no
                ' duplicates. Example: "PASSWORD" becomes "PASWORD".
                newKey += key(i)
            End If
        Next
        Return newKey
    End Function

    ''' <summary>
    ''' Metoda tworząca tabelę według algorytmu
    ''' </summary>
    ''' <param name="key">Klucz według którego ma być stworzona tablica</param>
    ''' <returns>Lista przedstawiająca tabelę algorytmu</returns>
    Friend Function generatePlayFairTable(key As String) As List(Of String)
        'Tabela wyjściowa
        Dim generatedTable As New List(Of String)
        'Dodanie tabeli z domyślnymi wartościami
        generatedTable.AddRange(startTable)
        'Dla każdego elementu klucza (i) odwróconego
        For i = key.Length - 1 To 0 Step -1
            'Dla każdego elementu Tabeli 
            For j As Integer = 0 To generatedTable.Count - 1
                'Jeżeli key(i) == tabela(j)
                If key(i) = generatedTable(j) Then
                    'Usuń pozycję tabela(j)
                    generatedTable.RemoveAt(j)
                    Exit For
                End If
            Next
            'Wsuń key(i) na początek tabeli
            generatedTable.Insert(0, key(i))
        Next


        Return generatedTable
    End Function

    ''' <summary>
    ''' Metoda wyświetlająca tekst zformatowany
    ''' </summary>
    ''' <param name="text">Tekst zformatowany</param>
    Private Sub displayFormatedText(text As String)
        For i As Integer = 0 To text.Length - 1
            ' Only complete pairs are printed. The formatted text is always of even length, so
            ' nothing is dropped.
            If (i + 1) Mod 2 = 0 Then
                Console.Write(text(i - 1) + text(i))
            End If
        Next
        Console.Write(vbNewLine)
    End Sub

    ''' <summary>
    ''' Metoda wyświetlająca tabelę w konsoli w postaci klucza
    ''' </summary>
    Private Sub displayTable()
        For i As Integer = 0 To composedTable.Count - 1
            Console.Write(composedTable(i) + ",")
            ' A line break after every fifth entry shows the list as the 5×5 square.
            If (i + 1) Mod 5 = 0 Then
                Console.Write(vbNewLine)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Metoda szyfrująca lub deszyfrująca tekst
    ''' </summary>
    ''' <param name="text">Tekst do zaszyfrowania lub odszyfrowania</param>
    ''' <param name="encryptTable">Tabela szyfrująca</param>
    ''' <param name="crypt">Co należy zrobić, True aby zaszyfrować, False aby odszyfrować</param>
    ''' <returns>Zaszyfrowany lub odszyfrowany tekst</returns>
    Friend Function encryptText(text As String, encryptTable As List(Of String), crypt As Boolean) As String

        Dim encryptString As String = ""

        'Macierz według której będzie szyfrowane i odszyfrowywane
        Dim key(5, 5) As String
        Dim row As Integer = 0
        Dim column As Integer = 0
        'Zapełnianie tablicy
        For i As Integer = 0 To composedTable.Count - 1
            key(row, column) = composedTable(i)
            column += 1
            If (i + 1) Mod 5 = 0 Then
                row += 1
                column = 0
            End If
        Next


        For i As Integer = 0 To text.Length - 1
            'Sprawdzanie czy zwykły element jest parzysty
            If (i + 1) Mod 2 = 0 Then
                'Sprawdzanie czy elementy są w tej samej kolumnie
                Dim index1 As Integer() = indexOf(text(i - 1))
                Dim index2 As Integer() = indexOf(text(i))

                ' Index 0 is the column. Equal columns mean a vertical shift, and equal rows mean
                ' a horizontal shift.
                If index1(0) = index2(0) Then
                    encryptString += sameColumn(index1, index2, key, crypt)
                    'Sprawdzanie czy elementy są w tym samym rzędzie
                ElseIf index1(1) = index2(1) Then
                    encryptString += sameRow(index1, index2, key, crypt)
                Else
                    encryptString += diffColumnRow(index1, index2, key, crypt)
                End If
            End If
        Next

        Return encryptString
    End Function

    ''' <summary>
    ''' Metoda przypisująca element do indeksu w klucza
    ''' </summary>
    ''' <param name="letter">Element do przyporządkowania</param>
    ''' <returns>Tablica z indeksami elementu w kluczu</returns>
    Private Function indexOf(letter As String) As Integer()
        ' Returns {column, row}, both 0-based, for a row-major 5×5 layout. Example: list index 9
        ' gives temp 10, column 4, row 1. A letter not in the table gives temp 0, which yields row
        ' -1.
        Dim temp As Integer = composedTable.IndexOf(letter) + 1
        Dim column As Integer = temp Mod 5
        If column = 0 Then
            column = 5
        End If
        Return {column - 1, CInt(Math.Ceiling(temp / 5) - 1)}
    End Function

    ''' <summary>
    ''' Metoda przesuwająca na statystycznych wierszach
    ''' </summary>
    ''' <param name="firstLetter">Tablica indeksów pierwszego elementu</param>
    ''' <param name="secoundLetter">Tablica indeksów drugiego elementu</param>
    ''' <param name="keyArray">Macierz klucza</param>
    ''' <param name="right">True w prawo, False w lewo</param>
    ''' <returns>Zaszyfrowane lub odszyfrowane słowo</returns>
    Private Function sameRow(firstLetter() As Integer, secoundLetter() As Integer, keyArray(,) As String, right As Boolean) As String
        Dim encryptString As String = ""
        Dim row As Integer = firstLetter(1)
        ' When True, each letter moves one column right, wrapping 4 to 0, which is used for
        ' encryption. When False, it moves left, wrapping 0 to 4, which is used for decryption.
        If right Then
            If (firstLetter(0) + 1) > 4 Then
                encryptString += keyArray(row, 0)
            Else
                encryptString += keyArray(row, firstLetter(0) + 1)
            End If
            If (secoundLetter(0) + 1) > 4 Then
                encryptString += keyArray(row, 0)
            Else
                encryptString += keyArray(row, secoundLetter(0) + 1)
            End If
        Else
            If (firstLetter(0) - 1) < 0 Then
                encryptString += keyArray(row, 4)
            Else
                encryptString += keyArray(row, firstLetter(0) - 1)
            End If
            If (secoundLetter(0) - 1) < 0 Then
                encryptString += keyArray(row, 4)
            Else
                encryptString += keyArray(row, secoundLetter(0) - 1)
            End If
        End If
        Return encryptString
    End Function

    ''' <summary>
    ''' Metoda przesuwająca na statystycznej kolumnie
    ''' </summary>
    ''' <param name="firstLetter">Tablica indeksów pierwszego elementu</param>
    ''' <param name="secoundLetter">Tablica indeksów drugiego elementu</param>
    ''' <param name="keyArray">Macierz klucza</param>
    ''' <param name="down">True w dół, False w górę</param>
    ''' <returns>Zaszyfrowane lub odszyfrowane słowo</returns>
    Private Function sameColumn(firstLetter() As Integer, secoundLetter() As Integer, keyArray(,) As String, down As Boolean) As String
        Dim encryptString As String = ""
        Dim column As Integer = firstLetter(0)
        ' When True, each letter moves one row down, wrapping 4 to 0, which is used for
        ' encryption. When False, it moves up.
        If down Then
            If (firstLetter(1) + 1) > 4 Then
                encryptString += keyArray(0, column)
            Else
                encryptString += keyArray(firstLetter(1) + 1, column)
            End If
            If (secoundLetter(1) + 1) > 4 Then
                encryptString += keyArray(0, column)
            Else
                encryptString += keyArray(secoundLetter(1) + 1, column)
            End If
        Else
            If (firstLetter(1) - 1) < 0 Then
                encryptString += keyArray(4, column)
            Else
                encryptString += keyArray(firstLetter(1) - 1, column)
            End If
            If (secoundLetter(1) - 1) < 0 Then
                encryptString += keyArray(4, column)
            Else
                encryptString += keyArray(secoundLetter(1) - 1, column)
            End If
        End If
        Return encryptString
    End Function

    ''' <summary>
    ''' Metoda podmieniająca litery 
    ''' </summary>
    ''' <param name="firstLetter">Tablica indeksów pierwszego elementu</param>
    ''' <param name="secoundLetter">Tablica indeksów drugiego elementu</param>
    ''' <param name="keyArray">Macierz klucza</param>
    ''' <param name="crypt">True szyfrowanie, false deszyfrowanie</param>
    ''' <returns>Zaszyfrowane lub odszyfrowane słowo</returns>
    Private Function diffColumnRow(firstLetter() As Integer, secoundLetter() As Integer, keyArray(,) As String, crypt As Boolean) As String
        Dim encryptString As String = ""
        If crypt Then
            ' The rectangle rule takes the first letter's row with the second letter's column, and
            ' then the reverse. Swapping corners is its own inverse, so decryption uses the same
            ' formula.
            encryptString += keyArray(firstLetter(1), secoundLetter(0))
            encryptString += keyArray(secoundLetter(1), firstLetter(0))
        Else
            encryptString += keyArray(firstLetter(1), secoundLetter(0))
            encryptString += keyArray(secoundLetter(1), firstLetter(0))
        End If
        Return encryptString
    End Function

End Module
