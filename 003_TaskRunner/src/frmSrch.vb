' Builds a web search or lookup address from the text typed into the form and the chosen radio
' option, then opens it in a browser. The search button percent-encodes the text, picks a site
' template from the checked option, adds the text to the top of the combo box's history, saves the
' form settings and closes the form before the browser opens. Load restores those saved settings
' and fills the Google:Translate language list. The window procedure override handles the
' end-of-session query. Closing disposes mySrch.
Imports System.ComponentModel
Public Class frmSrch

    ''' <summary>
    ''' Shared click handler for every search option. It moves focus to the control the next search
    ''' will read from: the language combo for Google:Translate, and the search text box for all
    ''' other options.
    ''' </summary>
    Private Sub rdoHndlr(ByVal sender As Object, ByVal e As EventArgs) _
    Handles rdoSchG.Click, rdoSchG.Click, rdoSchL.Click, rdoSchY.Click, rdoRefGD.Click, rdoRefT.Click, _
    rdoRefD.Click, rdoRefGM.Click, rdoRefGG.Click, rdoNwsG.Click, rdoNwsF.Click, _
    rdoNwsC.Click, rdoShpG.Click, rdoShpE.Click, rdoRefGT.Click 'Radio button event handler

        ' sender is typed as Object, so Name is resolved late-bound at run time.
        If sender.Name = "rdoRefGT" Then
            cboRefGT.Focus()
        Else
            cboSrch.Focus()
        End If
    End Sub 'Close R/O event handler

    ''' <summary>
    ''' Validates the input, builds the address, updates the history, saves settings and opens the
    ''' browser. Each Exit Try and each caught error still reaches the dispose calls after the Try
    ''' block.
    ''' </summary>
    Private Sub btnSrch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSrch.Click 'Search
        Dim mySR As New clsSR, myDB As New clsDB, myMisc As New clsMisc, _
        strSrch As String, arrSpecChar(,) As String, intMaxSearches As Integer, _
        intCntr As Integer, arrSrchHstry As ArrayList, htblOptions As Hashtable

        Try
            ' Whitespace-only input is rejected before any encoding, and focus is returned to the
            ' text box.
            If cboSrch.Text.Trim = "" Then
                MsgBox("Please enter a valid search string.", MsgBoxStyle.Exclamation)
                cboSrch.Focus()
                Exit Try
            End If

            '#####ENCODE SPECIAL CHARACTERS#####
            ReDim arrSpecChar(1, 23)
            ' Row 0 holds the characters to replace and row 1 holds their hex codes; the two rows
            ' are paired by column. "%" must stay in column 0, because every later replacement
            ' inserts a "%" that would otherwise be encoded a second time.
            arrSpecChar(0, 0) = "%"
            arrSpecChar(0, 1) = "$"
            arrSpecChar(0, 2) = "&"
            arrSpecChar(0, 3) = "+"
            arrSpecChar(0, 4) = ","
            arrSpecChar(0, 5) = "/"
            arrSpecChar(0, 6) = ":"
            arrSpecChar(0, 7) = ";"
            arrSpecChar(0, 8) = "="
            arrSpecChar(0, 9) = "?"
            arrSpecChar(0, 10) = "@"
            arrSpecChar(0, 11) = """"
            arrSpecChar(0, 12) = "<"
            arrSpecChar(0, 13) = ">"
            arrSpecChar(0, 14) = "#"
            arrSpecChar(0, 15) = "{"
            arrSpecChar(0, 16) = "}"
            arrSpecChar(0, 17) = "|"
            arrSpecChar(0, 18) = "\"
            arrSpecChar(0, 19) = "^"
            arrSpecChar(0, 20) = "~"
            arrSpecChar(0, 21) = "["
            arrSpecChar(0, 22) = "]"
            arrSpecChar(0, 23) = "'"

            arrSpecChar(1, 0) = "25"
            arrSpecChar(1, 1) = "24"
            arrSpecChar(1, 2) = "26"
            arrSpecChar(1, 3) = "2B"
            arrSpecChar(1, 4) = "2C"
            arrSpecChar(1, 5) = "2F"
            arrSpecChar(1, 6) = "3A"
            arrSpecChar(1, 7) = "3B"
            arrSpecChar(1, 8) = "3D"
            arrSpecChar(1, 9) = "3F"
            arrSpecChar(1, 10) = "40"
            arrSpecChar(1, 11) = "22"
            arrSpecChar(1, 12) = "3C"
            arrSpecChar(1, 13) = "3E"
            arrSpecChar(1, 14) = "23"
            arrSpecChar(1, 15) = "7B"
            arrSpecChar(1, 16) = "7D"
            arrSpecChar(1, 17) = "7C"
            arrSpecChar(1, 18) = "5C"
            arrSpecChar(1, 19) = "5E"
            arrSpecChar(1, 20) = "7E"
            arrSpecChar(1, 21) = "5B"
            arrSpecChar(1, 22) = "5D"
            arrSpecChar(1, 23) = "27"

            strSrch = cboSrch.Text.Trim

            ' Each character is replaced by "%" plus its code, so "a&b" becomes "a%26b". Replace
            ' works on the whole string, so every occurrence of a character is handled in one
            ' pass.
            For intCntr = 0 To UBound(arrSpecChar, 2)
                strSrch = strSrch.Replace(arrSpecChar(0, intCntr), "%" & arrSpecChar(1, intCntr))
            Next intCntr

            ' Spaces are converted after the special characters. A "+" typed by the user has
            ' already become "%2B", so it stays distinct from a "+" that stands for a space. The
            ' two reference sites put the text in the URL path and get "%20"; all other sites get
            ' "+".
            If rdoRefD.Checked Or rdoRefT.Checked Then
                strSrch = strSrch.Replace(" ", "%20")
            Else
                strSrch = strSrch.Replace(" ", "+")
            End If

            ' The first checked option in this chain decides the template. For Translate,
            ' cboRefGT.SelectedValue, such as "en|es", is appended after encoding, so its "|" is
            ' sent as is.
            If rdoSchG.Checked Then 'Google
                strSrch = "http://www.google.com/search?q=" & strSrch

            ElseIf rdoSchL.Checked Then 'Live
                strSrch = "http://search.live.com/results.aspx?q=" & strSrch

            ElseIf rdoSchY.Checked Then 'Yahoo
                strSrch = "http://search.yahoo.com/search?p=" & strSrch

            ElseIf rdoRefD.Checked Then 'Dictionary.com
                strSrch = "http://dictionary.reference.com/browse/" & strSrch

            ElseIf rdoRefT.Checked Then 'Thesaurus.com
                strSrch = "http://thesaurus.reference.com/browse/" & strSrch

            ElseIf rdoRefGD.Checked Then 'Google:Define
                strSrch = "http://www.google.com/search?q=define%3A" & strSrch

            ElseIf rdoRefGG.Checked Then 'Google:Groups
                strSrch = "http://groups.google.com/groups?ie=UTF-8&q=" & strSrch & "&qt_s=Search"

            ElseIf rdoRefGM.Checked Then 'Google:Maps
                strSrch = "http://maps.google.com/maps?q=" & strSrch

            ElseIf rdoRefGT.Checked Then 'Google:Translate
                'Return full URL with language pair substitution
                strSrch = "http://www.google.com/translate_t?hl=en&ie=UTF8&text=" & _
                strSrch & "&langpair=" & cboRefGT.SelectedValue

            ElseIf rdoNwsG.Checked Then 'Google:News
                strSrch = "http://news.google.com/news?q=" & strSrch

            ElseIf rdoNwsF.Checked Then 'Fox News
                strSrch = "http://search2.foxnews.com/search?ie=UTF-8&oe=UTF-8&client=my_frontend" & _
                "&proxystylesheet=my_frontend&output=xml_no_dtd&site=story&getfields=*&filter=0" & _
                "&sort=date%3AD%3AS%3Ad1&q=" & strSrch & "&qstr=&realm=fnc&random="

            ElseIf rdoNwsC.Checked Then 'CNN
                strSrch = "http://search.cnn.com/pages/search.jsp?query=" & strSrch

            ElseIf rdoShpG.Checked Then 'Google:Shopping
                strSrch = "http://www.google.com/products?q=" & strSrch

            ElseIf rdoShpE.Checked Then 'eBay
                strSrch = "http://search.ebay.com/search/search.dll?cgiurl=http%3A%2F%2Fcgi.ebay.com%2Fws%2F&fkr=1&from=R8&satitle=" & _
                strSrch & "&category0=&submitSearch=Search"
            Else
                ' With no option checked, the method stops before the history is changed or
                ' settings are saved.
                MsgBox("No search type was selected.", MsgBoxStyle.Information)
                Exit Try
            End If

            ' Saved options give the history length. If none are stored, the limit is 10. A stored
            ' value that CType cannot convert to Integer throws and goes to the Catch block.
            htblOptions = myDB.DeSer("Options", "Objs")

            If htblOptions Is Nothing Then
                intMaxSearches = 10
            Else
                intMaxSearches = CType(htblOptions("nudSrch.Text"), Integer)
            End If

            With cboSrch
                'Store search string in searching history
                arrSrchHstry = New ArrayList(.Items)
                ' Removing an existing copy first keeps entries unique. After the clear, the
                ' current text goes first and the older entries follow it.
                If arrSrchHstry.Contains(.Text.Trim) Then arrSrchHstry.Remove(.Text.Trim)
                .Items.Clear()
                .Items.Add(.Text.Trim)
                ' Items beyond the limit are dropped from the end. For example, items [b, a, c],
                ' text "a" and a limit of 2 become [a, b, c] and then [a, b].
                .Items.AddRange(arrSrchHstry.ToArray)
                'Trim search history length to max number of searches
                While .Items.Count > intMaxSearches : .Items.RemoveAt(.Items.Count - 1) : End While
            End With

            ' The address was built into strSrch before this point, so the form can be saved and
            ' closed before the browser is opened.
            mySR.Save("SrchConfig", Me)
            Me.Close()
            myMisc.OpenBrowser(strSrch)

        Catch ex As Exception
            ' Any failure is logged with its stack trace and shown to the user; the form stays
            ' open.
            myMisc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        ' Runs after both success and failure, releasing the helper objects created for this
        ' click.
        htblOptions = Nothing
        arrSrchHstry = Nothing
        mySR.Dispose()
        myDB.Dispose()
        myMisc.Dispose()
    End Sub 'Close btnSrch click

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub 'Cancel button handler

    ''' <summary>
    ''' Watches for message &amp;H11 and decides whether the base window procedure gets the original
    ''' message or a substitute.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As Message)
        'Handles WM_QUERYENDSESSION message from Windows to shutdown TR
        Dim mySysMsg As New Message, myDB As New clsDB, myMisc As New clsMisc

        Try
            ' Every other message goes straight to the base handler.
            If msg.Msg = &H11 Then
                ' The original message is passed on only when dtTasks has no rows and the query on
                ' tblTS returns Nothing. That query looks for rows whose SchTyp contains
                ' "shutdown" and whose NextRun is not "deactivated", comparing both in lower case.
                If dtTasks.Rows.Count = 0 And _
                    myDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%'" & _
                    " AND LOWER(NextRun)<>'deactivated'", True) Is Nothing Then

                    ' The database is closed before the message is handed to the base handler.
                    myDB.DBClose()
                    MyBase.WndProc(msg)
                    Exit Try 'Block shutdown if tasks are scheduled or a shutdown task is active

                Else
                    ' Otherwise the base handler receives a new message with code &H1F instead of
                    ' the original, and MenuExit is called with the original code.
                    mySysMsg.Msg = &H1F
                    MyBase.WndProc(mySysMsg)
                    MenuExit(msg.Msg)
                End If
            Else
                MyBase.WndProc(msg)
            End If
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        myDB.Dispose()
        myMisc.Dispose()
    End Sub 'Close WndProc override

    ''' <summary>
    ''' Restores the saved form state and then fills the translation language list. If either step
    ''' fails, the form closes.
    ''' </summary>
    Private Sub frmSrch_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim mySR As New clsSR, myMisc As New clsMisc, arrLangs As New ArrayList

        Try
            mySR.Restore("SrchConfig", Me)

            ' Cleared after Restore, so the search box always opens empty, whatever text was
            ' saved.
            cboSrch.Text = ""

            'Build language list for Google:Translate
            arrLangs.Add(New DictionaryEntry("ar|en", "Arabic to English"))
            arrLangs.Add(New DictionaryEntry("zh|en", "Chinese to English"))
            arrLangs.Add(New DictionaryEntry("zh-CN|zh-TW", "Chinese (Simplified to Traditional)"))
            arrLangs.Add(New DictionaryEntry("zh-TW|zh-CN", "Chinese (Traditional to Simplified)"))
            arrLangs.Add(New DictionaryEntry("en|ar", "English to Arabic"))
            arrLangs.Add(New DictionaryEntry("en|zh-CN", "English to Chinese (Simplified)"))
            arrLangs.Add(New DictionaryEntry("en|zh-TW", "English to Chinese (Traditional)"))
            arrLangs.Add(New DictionaryEntry("en|fr", "English to French"))
            arrLangs.Add(New DictionaryEntry("en|de", "English to German"))
            arrLangs.Add(New DictionaryEntry("en|it", "English to Italian"))
            arrLangs.Add(New DictionaryEntry("en|ja", "English to Japanese"))
            arrLangs.Add(New DictionaryEntry("en|ko", "English to Korean"))
            arrLangs.Add(New DictionaryEntry("en|pt", "English to Portuguese"))
            arrLangs.Add(New DictionaryEntry("en|ru", "English to Russian"))
            arrLangs.Add(New DictionaryEntry("en|es", "English to Spanish"))
            arrLangs.Add(New DictionaryEntry("fr|en", "French to English"))
            arrLangs.Add(New DictionaryEntry("fr|de", "French to German"))
            arrLangs.Add(New DictionaryEntry("de|en", "German to English"))
            arrLangs.Add(New DictionaryEntry("de|fr", "German to French"))
            arrLangs.Add(New DictionaryEntry("it|en", "Italian to English"))
            arrLangs.Add(New DictionaryEntry("ja|en", "Japanese to English"))
            arrLangs.Add(New DictionaryEntry("ko|en", "Korean to English"))
            arrLangs.Add(New DictionaryEntry("pt|en", "Portuguese to English"))
            arrLangs.Add(New DictionaryEntry("ru|en", "Russian to English"))
            arrLangs.Add(New DictionaryEntry("es|en", "Spanish to English"))

            ' Each DictionaryEntry shows its Value and yields its Key. That Key is the language
            ' pair the search button appends.
            cboRefGT.DataSource = arrLangs
            cboRefGT.DisplayMember = "Value"
            cboRefGT.ValueMember = "Key"
            ' Selects English to Spanish by key; this has to happen after the data source is
            ' bound.
            cboRefGT.SelectedValue = "en|es"

        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            ' If loading fails, the form is closed instead of being shown half filled.
            Me.Close()
        End Try

        mySR.Dispose()
        myMisc.Dispose()
    End Sub 'Close frmSrch_Load

    Private Sub frmSrch_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Dim myMisc As New clsMisc

        ' mySrch is disposed and set to Nothing before MemCleanup runs.
        If mySrch IsNot Nothing Then mySrch.Dispose()
        mySrch = Nothing
        myMisc.MemCleanup()
        myMisc.Dispose()
    End Sub

End Class
