''' <summary>
''' Maps a language code plus a numeric message ID, or a language code plus a button keyword, to
''' display text for licensing, activation, deactivation and subscription screens. Each of the two
''' public entry points uses a Select Case on the code to pick one of six private per-language
''' tables. Any code that is not listed is served from the English table. Each table is itself a
''' Select Case returning a literal string, and its Case Else returns a not-defined notice naming
''' the requested ID instead of throwing. The class has no fields, so calls share no state and may
''' come in any order, and in every language only message 10172 calls back into GetButtonText to
''' embed the localized Next caption.
''' </summary>
Public Class Messages
    ''' <summary>
    ''' Returns the message text for MessageNumber in the given language. The result can still
    ''' contain placeholder tokens such as %s, %d, %n or %s1 to %s3. Nothing in this class fills
    ''' them in, so the caller has to replace them before display. Example: GetMessage("NL", 10001)
    ''' goes to GetMessageNL and returns "Versie".
    ''' </summary>
    Public Function GetMessage(ByVal Language As String, ByVal MessageNumber As Double) As String

        ' The language code is tested against six literal codes. The first matching Case returns
        ' at once, so a call never reaches more than one table.
        Select Case Language
            Case "EN"
                Return GetMessageEN(MessageNumber)
            Case "NL"
                Return GetMessageNL(MessageNumber)
            Case "DE"
                Return GetMessageDE(MessageNumber)
            Case "FR"
                Return GetMessageFR(MessageNumber)
            Case "ES"
                Return GetMessageES(MessageNumber)
            Case "DK"
                Return GetMessageDK(MessageNumber)
            ' Any code not listed above gets the English table, so an unsupported language still
            ' gets readable text rather than Nothing. Example: GetMessage("IT", 10180) returns
            ' "Your license is activated.".
            Case Else
                Return GetMessageEN(MessageNumber)
        End Select

    End Function
    ''' <summary>
    ''' Returns the localized caption for a button keyword: OK, Cancel, Activate, Order, Unlock,
    ''' Paste, Next or Copy. Dispatch mirrors GetMessage: six listed codes, and English for
    ''' everything else. Keyword matching ignores letter case because each per-language table
    ''' upper-cases Word first, so "next", "Next" and "NEXT" all give the same caption.
    ''' </summary>
    Public Function GetButtonText(ByVal Language As String, ByVal Word As String) As String
        Select Case Language
            Case "EN"
                Return GetButtonTextEN(Word)
            Case "NL"
                Return GetButtonTextNL(Word)
            Case "DE"
                Return GetButtonTextDE(Word)
            Case "FR"
                Return GetButtonTextFR(Word)
            Case "ES"
                Return GetButtonTextES(Word)
            Case "DK"
                Return GetButtonTextDK(Word)
            ' Unknown language codes fall back to English captions, the same as GetMessage. A
            ' dialog built with an unsupported code therefore shows English for both its messages
            ' and its buttons.
            Case Else
                Return GetButtonTextEN(Word)
        End Select
    End Function
    ''' <summary>
    ''' English message table and the largest of the six. Besides the shared IDs 10000 to 10300 and
    ''' 10999, it also defines the 11000 and 12000 series used for API-key and subscription screens.
    ''' The Double argument is compared numerically with each Integer Case value. So 10180.0 matches
    ''' Case 10180, while a fractional value such as 10180.5 matches nothing and lands in Case Else.
    ''' </summary>
    Private Function GetMessageEN(ByVal MessageNumber As Double) As String
        Select Case MessageNumber
            Case 10000
                ' %s marks where the caller inserts a value. Here it follows the word, but the
                ' other tables put it elsewhere ("%s info" in Dutch, "Info %s" in German), so
                ' callers must substitute by token rather than by position.
                Return "About %s"
            Case 10001
                Return "Version"
            Case 10002
                ' vbCrLf splits this text into two lines, so any label that shows it needs room
                ' for a second line. The other tables use the same two-line layout for 10002.
                Return "Copyright © 1998-2014 ValneRio." & vbCrLf & "All rights reserved."
            Case 10003
                Return "Warning: This computer program is protected by copyright law and international treaties. Unauthorized reproduction or distribution of this program, or any portion of it, may result in severe civil and criminal penalties, and will be prosecuted to the maximum extent possible under the law."
            Case 10004
                Return "This product is licensed."
            Case 10005
                Return "You are licensed to use the product until %d."
            Case 10006
                ' Carries two separate tokens: %n for a day count and %d for a date. With 14 days,
                ' replacing %n gives "You can test this software for 14 days until %d.", and %d
                ' still has to be replaced on its own.
                Return "You can test this software for %n days until %d."
            Case 10007
                Return "Your trial period is over. You can choose to buy a license key online or you can uninstall this program."
            Case 10008
                Return "The previous license key is deactivated."
            Case 10009
                Return "Deactivation code: %s"
            Case 10010
                Return "Your computer key is %s"
            Case 10011
                Return "Old computer key: %s"
            Case 10100
                Return "Activate your license"
            Case 10101
                Return "How to activate your license?"
            Case 10102
                Return "Activate automatically over the internet"
            Case 10103
                Return "Manually because I'm not connected to the internet"
            Case 10110
                Return "Enter your username and password"
            Case 10111
                Return "User name:"
            Case 10112
                Return "Password:"
            Case 10150
                Return "Request or enter the license key you received"
            Case 10151
                Return "Request a license key"
            Case 10152
                Return "Enter your license key"
            Case 10160
                ' The numbered tokens %s1, %s2 and %s3 each sit between vbCrLf breaks. Each of
                ' them starts with the characters %s, so a caller that replaced a bare %s first
                ' would corrupt all three. The numbered tokens must be substituted before any
                ' plain %s.
                Return "Please visit our website www.ValneRio.com and click on 'My account' in the upper right corner. Then you click 'Activate' in the left menu. " & vbCrLf & vbCrLf & "First select %s1 from the product list and enter your username and password that you received from us by mail. " & vbCrLf & vbCrLf & "Also enter your current computer key. %s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "You can copy this computer key to your clipboard."
            Case 10170
                Return "License key"
            Case 10171
                Return "Enter license key"
            Case 10172
                ' Built at call time from GetButtonText with a fixed "EN" code and the keyword
                ' "Next". That call reaches GetButtonTextEN, is upper-cased to NEXT and returns
                ' "Next", giving "Enter the license key you received and click Next in order to
                ' activate it.". Changing the NEXT caption in GetButtonTextEN changes this message
                ' as well.
                Return "Enter the license key you received and click " & Me.GetButtonText("EN", "Next") & " in order to activate it."
            Case 10180
                Return "Your license is activated."
            Case 10181
                Return "Invalid key."
            Case 10182
                ' This entry, 10282, 12009 and 12010 all end in %s, so the caller can append a
                ' reason after the fixed sentence. Without a substitution the literal %s is shown.
                Return "Problem while activating your license. %s"
            Case 10190
                Return "Results"
            Case 10200
                Return "Deactivate your license"
            Case 10201
                Return "ATTENTION !"
            Case 10202
                Return "Deactivating is only done if you want to remove the license key from this computer " & vbCrLf & "and move the license key to another computer. " & vbCrLf & "Deactivating here will disable your current license key on this system." & vbCrLf & vbCrLf & "Are you sure to deactivate the license key on this system?"
            Case 10211
                Return "How to deactivate your license?"
            Case 10212
                Return "Deactivate automatically over the internet"
            Case 10213
                Return "Manually because I'm not connected to the internet"
            Case 10260
                Return "Please visit our website www.ValneRio.com and click on 'My account' in the upper right corner. Then you click 'Deactivate' in the left menu. " & vbCrLf & vbCrLf & "First select %s1 from the product list and enter your username and password that you received from us by mail. " & vbCrLf & vbCrLf & "Also enter this data: " & vbCrLf & "%s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "You can copy this message to your clipboard."
            Case 10280
                Return "Your license is deactivated."
            Case 10282
                Return "Problem while deactivating your license. %s"
            Case 10300
                Return "You have no administrative rights. Please contact your system administrator. "
            ' IDs 11000 to 11008 exist only in this English table. Requesting one of them with
            ' another listed code, for example GetMessage("DE", 11001), reaches that language's
            ' Case Else and returns its not-defined notice, not the English label.
            Case 11000
                Return "Product Order API Key:"
            Case 11001
                Return "Product code:"
            Case 11002
                Return "Computer key:"
            Case 11003
                Return "Enter your username and API key"
            Case 11004
                Return "The username is typically the email address of the person who bought the license(s). The API key can be found at https://www.valnerio.com/my-account/api-keys/."
            Case 11005
                Return "My API keys"
            Case 11006
                Return "This subscription is active."
            Case 11007
                Return "Username: %s"
            Case 11008
                Return "Product Order API Key: %s"
            ' The 12000 series repeats several texts from the 10200 deactivation series (12001 and
            ' 10201 both return "ATTENTION !") but keeps its own IDs. Editing one wording
            ' therefore leaves the other unchanged.
            Case 12000
                Return "Deactivate your subscription"
            Case 12001
                Return "ATTENTION !"
            Case 12002
                Return "Deactivating is only done if you want to remove the subscription from this computer " & vbCrLf & "and move the subscription to another computer. " & vbCrLf & "Deactivating here will disable your current subscription on this system." & vbCrLf & vbCrLf & "Are you sure to remove your subscription from this system?"
            Case 12003
                Return "How to remove your subscription?"
            Case 12004
                Return "Deactivate automatically over the internet"
            Case 12005
                Return "Manually because I'm not connected to the internet"
            Case 12006
                Return "Enter your username and API key"
            Case 12007
                Return "Username:"
            Case 12008
                Return "Product Order API Key:"
            Case 12009
                Return "Problem while activating your subscription. %s"
            Case 12010
                Return "Problem while deactivating your subscription. %s"
            Case 12011
                Return "Your subscription is active."
            Case 12012
                Return "Your subscription is deactivated."
            ' 10999 comes after the 12000 series, but Select Case matches by value, not by
            ' position. The Case lines can be reordered freely as long as no value appears twice;
            ' if a value were duplicated, only its first Case would ever be returned.
            Case 10999
                Return "Error encountered: %s"
            ' Unknown IDs produce a notice instead of an exception. Concatenation turns the Double
            ' into text, so GetMessage("EN", 42) returns "Message ID 42 not defined!".
            Case Else
                Return "Message ID " & MessageNumber & " not defined!"
        End Select
    End Function
    ''' <summary>
    ''' English button captions. The keyword may arrive in any letter case, and each caption is
    ''' returned with its own fixed casing.
    ''' </summary>
    Private Function GetButtonTextEN(ByVal Word As String) As String
        ' Word is ByVal, so upper-casing it leaves the caller's string untouched. It lets every
        ' Case label be written in capitals, and it also means the Case Else notice shows the
        ' keyword in capitals.
        Word = UCase(Word)
        Select Case Word
            Case "OK"
                Return "OK"
            Case "CANCEL"
                Return "Cancel"
            Case "ACTIVATE"
                Return "Activate"
            Case "ORDER"
                Return "Order"
            Case "UNLOCK"
                ' The keyword UNLOCK returns the caption "Deactivate", so a button keyed on UNLOCK
                ' shows the deactivation wording.
                Return "Deactivate"
            Case "PASTE"
                Return "Paste"
            Case "NEXT"
                Return "Next"
            Case "COPY"
                Return "Copy"
            ' Example: GetButtonText("EN", "Help") becomes HELP, matches no Case, and returns
            ' "Message ID HELP not defined!".
            Case Else
                Return "Message ID " & Word & " not defined!"
        End Select
    End Function
    ''' <summary>
    ''' Dutch message table. It defines the same IDs as the English table from 10000 to 10300 plus
    ''' 10999, with no 11000 or 12000 entries. Requests for those two series end in this table's
    ''' Case Else.
    ''' </summary>
    Private Function GetMessageNL(ByVal MessageNumber As Double) As String
        Select Case MessageNumber
            Case 10000
                Return "%s info"
            Case 10001
                Return "Versie"
            Case 10002
                Return "Copyright © 1998-2014 ValneRio." & vbCrLf & "Alle rechten voorbehouden."
            Case 10003
                Return "Waarschuwing: dit computerprogramma is auteursrechterlijk beschermd. Onrechtmatige verveelvoudiging of distributie van dit programma, of een gedeelte ervan is verboden en strafbaar, en zal met alle beschikbare juridische middelen worden bestreden. "
            Case 10004
                Return "Een gebruiksrecht voor dit product is verleend."
            Case 10005
                Return "Je kan dit product gebruiken tot %d."
            Case 10006
                Return "Je kan dit product %n dagen testen tot %d."
            Case 10007
                Return "Je evaluatie periode is voorbij. Je kan een licentie code online aankopen of het programma deïnstalleren."
            Case 10008
                Return "De vorige licentie code is vrijgegeven."
            Case 10009
                Return "Vrijgave code: %s"
            Case 10010
                Return "Uw computer code is %s"
            Case 10011
                Return "Oude computer code: %s"
            Case 10100
                Return "Activeer je licentie"
            Case 10101
                Return "Hoe wil je je licentie activeren?"
            Case 10102
                Return "Automatisch activeren over het internet"
            Case 10103
                Return "Manueel omdat ik niet over een internet connectie beschik"
            Case 10110
                Return "Geef je gebruikersnaam en paswoord in"
            Case 10111
                Return "Gebruikersnaam:"
            Case 10112
                Return "Paswoord:"
            Case 10150
                Return "Aanvraag of ingave van je licentie code"
            Case 10151
                Return "Vraag een licentie code aan"
            Case 10152
                Return "Geef je licentie code in"
            Case 10160
                Return "Bezoek onze website www.ValneRio.com en klik op 'My account' rechtsboven. Dan klik je op 'Activate' in het linker menu. " & vbCrLf & vbCrLf & "Eerst selecteer je %1 in de productenlijst en geef je je gebruikersnaam en wachtwoord op zoals je die van ons ontvangen hebt per email. " & vbCrLf & vbCrLf & "Ook moet je je computer key opgeven. %s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "Je kan deze computer key kopiëren naar je klembord."
            Case 10170
                Return "Licentie code"
            Case 10171
                Return "Geef je licentie code in"
            Case 10172
                ' Composed the same way as the English 10172 but with the "NL" code.
                ' GetButtonTextNL supplies "Volgende", so the sentence reads "... en klik Volgende
                ' om dit product te activeren.".
                Return "Geef de ontvangen licentie code in en klik " & Me.GetButtonText("NL", "Next") & " om dit product te activeren."
            Case 10180
                Return "Jouw licentie is geactiveerd."
            Case 10181
                Return "De opgegeven licentie code is ongeldig."
            Case 10182
                Return "Er is een probleem opgetreden bij het activeren van je licentie. %s"
            Case 10190
                Return "Resultaat"
            Case 10200
                Return "Geef je licentie vrij"
            Case 10201
                Return "OPGELET !"
            Case 10202
                Return "Vrijgeven wordt alleen gedaan wanneer je de licentie code van deze computer wilt verwijderen " & vbCrLf & "en deze wilt verplaatsen naar een andere computer. " & vbCrLf & "Deze vrijgave verwijdert de huidige licentie code van je systeem." & vbCrLf & vbCrLf & "Ben je zeker dat je wilt verdergaan?"
            Case 10211
                Return "Hoe wil je je licentie vrijgeven?"
            Case 10212
                Return "Automatisch vrijgeven over het internet"
            Case 10213
                Return "Manueel omdat ik niet over een internet connectie beschik"
            Case 10260
                Return "Bezoek onze website www.ValneRio.com en klik op 'My account' rechts boven. Dan klik je op 'Deactivate' in het linker menu. " & vbCrLf & vbCrLf & "Eerst selecteer je %1 in de productenlijst en geef je je gebruikersnaam en wachtwoord op zoals je die van ons ontvangen hebt per email. " & vbCrLf & vbCrLf & "Ook moet je deze informatie toevoegen: " & vbCrLf & "%s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "We zullen zo spoedig mogelijk antwoorden." & vbCrLf & vbCrLf & "Je kan dit bericht kopiëren naar je klembord."
            Case 10280
                Return "Jouw licentie code is vrijgegeven."
            Case 10282
                Return "Er is een probleem opgetreden bij het vrijgeven van je licentie. %s"
            Case 10300
                Return "Je hebt geen admin rechten. Contacteer je systeembeheerder. "
            Case 10999
                Return "Probleem opgetreden: %s"
            ' The not-defined notice is itself Dutch. Requesting 11002 returns "Message ID 11002
            ' niet gedefiniëerd!".
            Case Else
                Return "Message ID " & MessageNumber & " niet gedefiniëerd!"
        End Select
    End Function
    ''' <summary>
    ''' Dutch button captions. It uses the same keyword set and upper-casing as the English table,
    ''' and an unknown keyword is echoed back in capitals inside a Dutch notice.
    ''' </summary>
    Private Function GetButtonTextNL(ByVal Word As String) As String
        Word = UCase(Word)
        Select Case Word
            Case "OK"
                Return "OK"
            Case "CANCEL"
                Return "Annuleren"
            Case "ACTIVATE"
                Return "Activeren"
            Case "ORDER"
                Return "Bestellen"
            Case "UNLOCK"
                Return "Vrijgeven"
            Case "PASTE"
                Return "Plakken"
            Case "NEXT"
                Return "Volgende"
            Case "COPY"
                Return "Kopiëren"
            Case Else
                Return "Message ID " & Word & " niet gedefiniëerd!"
        End Select
    End Function
    ''' <summary>
    ''' German message table with the same ID set as the Dutch one. Its 10002 entry returns the
    ''' English rights line, and 10160 and 10260 are longer step-by-step texts that still carry the
    ''' %s1, %s2 and %s3 tokens. Callers can substitute them the same way as for English.
    ''' </summary>
    Private Function GetMessageDE(ByVal MessageNumber As Double) As String
        Select Case MessageNumber
            Case 10000
                Return "Info %s"
            Case 10001
                Return "Version"
            Case 10002
                Return "Copyright © 1998-2014 ValneRio." & vbCrLf & "All rights reserved."
            Case 10003
                Return "Achtung: Dieses Programm ist weltweit urheberrechtlich geschützt. Unbefugte Vervielfältigung oder unbefugter Vertrieb dieses Programms oder eines Teils davon sind strafbar. Dies wird sowohl straf- als auch zivilrechtlich verfolgt und kann schwere Strafen und Schadenersatzforderungen zur Folge haben."
            Case 10004
                Return "Dieses Produkt ist lizenziert."
            Case 10005
                Return "Der Lizenzschlüssel dieser Software ist gültig bis zum %d"
            Case 10006
                Return "Sie können diese Version %n Tage testen bis zum %d"
            Case 10007
                Return "Ihre Testphase ist vorbei. Sie können jetzt einen Lizenzschlüssel online bestellen oder die Software deinstallieren."
            Case 10008
                Return "Der vorherige Lizenzschlüssel ist freigeschaltet."
            Case 10009
                Return "Freischaltcode: %s"
            Case 10010
                Return "Ihre Computer Key ist %s"
            Case 10011
                Return "Alter Computer Key: %s"
            Case 10100
                Return "Aktivieren Sie Ihre Lizenz"
            Case 10101
                Return "Wie kann ich meine Lizenz aktivieren?"
            Case 10102
                Return "Automatisch über das Internet aktivieren."
            Case 10103
                Return "Manuell aktivieren, da dieser Rechner nicht mit dem Internet verbunden ist."
            Case 10110
                Return "Bitte geben Sie Ihren Benutzernamen und Passwort ein"
            Case 10111
                Return "Benutzername:"
            Case 10112
                Return "Passwort:"
            Case 10150
                Return "Lizenzschlüssel anfordern oder vorhandene Lizenz eingeben"
            Case 10151
                Return "Lizenzschlüssel anfordern"
            Case 10152
                Return "Lizenzschlüssel eingeben"
            Case 10160
                Return "Besuchen Sie unsere website www.ValneRio.com und wählen Sie 'My Account' oben rechts am Bildschirm. Ein neues Fenster öffnet sich. Wählen Sie hier den Menüpunkt 'Activate' aus der Navigation links aus. Jetzt werden vier Eingabezeilen in der rechten Fensterhilfe angezeigt. " & vbCrLf & vbCrLf & "Wählen Sie %s1 aus der Auswahlliste hinter dem Stichwort 'Product'. Anschließend geben Sie Ihren Benutzername und Ihr Passwort, die Sie von uns per E-Mail erhalten haben, in die entsprechenden Zeilen ein. " & vbCrLf & vbCrLf & "Geben Sie zuletzt noch den comuter key %s2 ein und bestätigigen Sie die Eingaben mit 'Activate' " & vbCrLf & "%s3" & vbCrLf & vbCrLf & "Sie können den comuter key in den Zwischenspeicher kopieren."
            Case 10170
                Return "Lizenzschlüssel"
            Case 10171
                Return "Geben Sie ihren Lizenzschlüssel ein"
            Case 10172
                ' The "DE" code makes GetButtonTextDE supply "Weiter", giving "... und klicken Sie
                ' auf Weiter um diesen zu aktivieren.".
                Return "Geben Sie ihren Lizenzschlüssel ein und klicken Sie auf " & Me.GetButtonText("DE", "Next") & " um diesen zu aktivieren."
            Case 10180
                Return "Ihr Lizenzschlüssel ist aktiviert."
            Case 10181
                Return "Ungültiger Lizenzschlüssel."
            Case 10182
                Return "Es ist ein Problem während der Aktivierung aufgetreten. %s"
            Case 10190
                Return "Resultat"
            Case 10200
                Return "Entsichern Sie Ihren Lizenzschlüssel"
            Case 10201
                Return "ACHTUNG !"
            Case 10202
                Return "Die deaktivierung wird nur durchgeführt, wenn Sie den Lizenzschlüssel von diesem Computer entfernen " & vbCrLf & "und Ihnen auf einen anderen Computer übertragen möchten. " & vbCrLf & "Die deaktivierung wird Ihren bisherigen Lizenzschlüssel für diesen Rechner deaktivieren." & vbCrLf & vbCrLf & "Sind Sie sicher, das Sie den Lizenzkey deaktivieren möchten?"
            Case 10211
                Return "Wie kann ich meine Lizenz deaktivieren?"
            Case 10212
                Return "Automatisch über das Internet deaktivieren"
            Case 10213
                Return "Manuell deaktivieren, da dieser Rechner keine Internetverbindung besitzt"
            Case 10260
                Return "Besuchen Sie unsere website www.ValneRio.com und wählen Sie 'My Account' oben rechts am Bildschirm. Ein neues Fenster öffnet sich. Wählen Sie hier den Menüpunkt 'Deactivate' aus der Navigation links aus. Jetzt werden 5 Eingabezeilen in der rechten Fensterhilfe angezeigt. " & vbCrLf & vbCrLf & "Wählen Sie %s1 aus der Auswahlliste hinter dem Stichwort 'Product'. Anschließend geben Sie Ihren Benutzername und Ihr Passwort, die Sie von uns per E-Mail erhalten haben, in die entsprechenden Zeilen ein. " & vbCrLf & vbCrLf & "Geben Sie zuletzt noch: " & vbCrLf & "%s2" & vbCrLf & "%s3ein und bestätigigen Sie die Eingaben mit 'Deactivate' " & vbCrLf & vbCrLf & "Sie können diesen Text in den Zwischenspeicher kopieren."

            Case 10280
                Return "Ihr Lizenzschlüssel wurde deaktiviert."
            Case 10282
                Return "Es ist ein Problem während der Deaktivierung aufgetreten. %s"
            Case 10300
                Return "Sie haben keine Verwaltungsrechte. Treten Sie bitte mit Ihrem Systemverwalter in Verbindung. "
            Case 10999
                Return "Fehler aufgetreten: %s"
            ' Unknown IDs give a German notice. For 42 the result is "Nachrichten ID 42 nicht
            ' definiert!".
            Case Else
                Return "Nachrichten ID " & MessageNumber & " nicht definiert!"
        End Select
    End Function
    ''' <summary>
    ''' German button captions. UNLOCK maps to "Deaktivieren", and an unknown keyword comes back
    ''' upper-cased inside a German notice.
    ''' </summary>
    Private Function GetButtonTextDE(ByVal Word As String) As String
        Word = UCase(Word)
        Select Case Word
            Case "OK"
                Return "OK"
            Case "CANCEL"
                Return "Abbrechen"
            Case "ACTIVATE"
                Return "Aktivieren"
            Case "ORDER"
                Return "Bestellen"
            Case "UNLOCK"
                Return "Deaktivieren"
            Case "PASTE"
                Return "Einfügen"
            Case "NEXT"
                Return "Weiter"
            Case "COPY"
                Return "Kopieren"
            Case Else
                Return "Nachrichten ID " & Word & " nicht definiert!"
        End Select
    End Function
    ''' <summary>
    ''' French message table with the same ID set as the Dutch and German tables, and 10002 again
    ''' returns the English rights line. Its manual activation and deactivation texts, 10160 and
    ''' 10260, ask the user to send a mail rather than fill in a website form. They keep the same
    ''' %s1 to %s3 tokens, so substitution code can treat every language alike.
    ''' </summary>
    Private Function GetMessageFR(ByVal MessageNumber As Double) As String
        Select Case MessageNumber
            Case 10000
                Return "A propos de %s"
            Case 10001
                Return "Version"
            Case 10002
                Return "Copyright © 1998-2014 ValneRio." & vbCrLf & "All rights reserved."
            Case 10003
                Return "Attention: Ce programme est protégé par des traités internationaux et des lois sur le copyright. Toutereproduction ou distribution non autorisée de ce programme ou partie de celui-ci, pourra résulter en des dommages civiles  et criminels, et sera poursuivi pour la peine maximale requise par la loi."
            Case 10004
                Return "Ce produit est autorisé."
            Case 10005
                Return "Vous êtes autorisé à utiliser ce produit jusqu'à %d."
            Case 10006
                Return "Vous pouvez tester ce logiciel pendant %n jours jusqu'à %d."
            Case 10007
                Return "Votre période de test est terminée. Vous pouvez opter pour l'achat en ligne d'une clef de licenceou vous pouvez désinstaller ce programme."
            Case 10008
                Return "La précédente clef de licence est déverrouillée."
            Case 10009
                Return "Code de déverrouillage: %s"
            Case 10010
                Return "Votre nouvelle clef d'ordinateur est %s"
            Case 10011
                Return "Ancienne clef d'ordinateur: %s"
            Case 10100
                Return "Activer votre licence"
            Case 10101
                Return "Comment activer votre licence?"
            Case 10102
                Return "Activer automatiquement via Internet."
            Case 10103
                Return "Manuellement car je ne suis pas connecté à Internet."
            Case 10110
                Return "Entrez votre nom utilisateur et votre mot de passe"
            Case 10111
                Return "Nom utilisateur:"
            Case 10112
                Return "Mot de passe:"
            Case 10150
                Return "Demandez ou entrez la clef de licence reçue"
            Case 10151
                Return "Demander une clef de licence"
            Case 10152
                Return "Entrez votre clef de licence"
            Case 10160
                Return "Envoyez un mail à registrations@ValneRio.com dans lequel vous indiquez clairement que vous souhaitez recevoir une clef de licence pour %s1. " & vbCrLf & vbCrLf & "Si vous achetez ce produit en ligne via Internet, SVP inclure votre ID de transaction. " & vbCrLf & "Si vous achetez ce produit ailleurs, SVP communiquer le nom utilisateur et mot de passe reçus." & vbCrLf & vbCrLf & "Egalement, inclure cette donnée: " & vbCrLf & "%s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "Nous répondrons le plus rapidement possible." & vbCrLf & vbCrLf & "Vous pouvez copier ce message dans le presse-papier."
            Case 10170
                Return "Clef de licence:"
            Case 10171
                Return "Entrez la clef de licence"
            Case 10172
                ' The "FR" code routes to GetButtonTextFR, whose NEXT entry returns "Next", so
                ' that word is what appears in this sentence. Editing that caption edits this
                ' message too.
                Return "Entrez la clef de licence reçue et cliquez sur " & Me.GetButtonText("FR", "Next") & " afin de l'activer."
            Case 10180
                Return "Votre licence est activée."
            Case 10181
                Return "La clef de la licence est incorrecte. Merci de corriger."
            Case 10182
                Return "Problème lors de l'activation de votre licence. %s"
            Case 10190
                Return "Résultat"
            Case 10200
                Return "Déverrouiller votre licence"
            Case 10201
                Return "ATTENTION !"
            Case 10202
                Return "Le déverrouillage est fait uniquement si vous souhaitez supprimer la clef de licence de cet ordinateur" & vbCrLf & "et déplacer la clef de licence vers un autre ordinateur. " & vbCrLf & "Déverrouiler désactivera votre clef de licence de ce système." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir déverrouiller la clef de ce système?"
            Case 10211
                Return "Comment déverrouiller votre licence?"
            Case 10212
                Return "Désactiver automatiquement via Internet."
            Case 10213
                Return "Manuellement car je ne suis pas connecté à Internet."
            Case 10260
                Return "Envoyez un mail à  registrations@ValneRio.com dans lequel vousindiquez clairement que vous souhaitez déverrouiller votre licence of %s1 de cet ordinateur. " & vbCrLf & vbCrLf & "Si vous achetez ce produit en ligne via Internet, SVP communiquer votre nom utilisateur et mot de passe. " & vbCrLf & "Si vous achetez ce produit ailleurs, SVP communiquer le nom utilisateur et mot de passe reçus." & vbCrLf & vbCrLf & "Egalement, inclure cette donnée: " & vbCrLf & "%s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "Nous répondrons le plus rapidement possible." & vbCrLf & vbCrLf & "Vous pouvez copier ce message dans le presse-papier."
            Case 10280
                Return "Votre licence est désactivée."
            Case 10282
                Return "Problème lors de la désactivation de votre licence. %s"
            Case 10300
                Return "Vous n'avez aucun droit administratif. Contactez s'il vous plaît votre administrateur de système. "
            Case 10999
                Return "Erreur rencontrée: %s"
            Case Else
                ' Unknown IDs give a French notice. For 42 the result is "Message ID 42 non
                ' défini!".
                Return "Message ID " & MessageNumber & " non défini!"
        End Select
    End Function
    ''' <summary>
    ''' French button captions. Message 10172 above embeds whatever this table's NEXT entry returns.
    ''' </summary>
    Private Function GetButtonTextFR(ByVal Word As String) As String
        Word = UCase(Word)
        Select Case Word
            Case "OK"
                Return "OK"
            Case "CANCEL"
                Return "Annuler"
            Case "ACTIVATE"
                Return "Activate"
            Case "ORDER"
                Return "Acheter"
            Case "UNLOCK"
                Return "Déverrouiller"
            Case "PASTE"
                Return "Coller"
            Case "NEXT"
                Return "Next"
            Case "COPY"
                Return "Copier"
            Case Else
                Return "Message ID " & Word & " non défini!"
        End Select
    End Function
    ''' <summary>
    ''' Spanish message table with the same ID set as the Dutch, German and French tables. Its
    ''' manual texts 10160 and 10260 follow the mail-based wording of the French table and keep the
    ''' %s1 to %s3 tokens.
    ''' </summary>
    Private Function GetMessageES(ByVal MessageNumber As Double) As String
        Select Case MessageNumber
            Case 10000
                Return "Acerca de %s"
            Case 10001
                Return "Versión"
            Case 10002
                Return "Copyright © 1998-2014 ValneRio." & vbCrLf & "Todos los derechos reservados."
            Case 10003
                Return "Advertencia: Este programa está protegido por leyes de derecho de autor y tratados internacionales. La reproducción o la distribución no autorizada de este programa, o cualquier porción de éste, está penada por la ley con severas sanciones civiles y penales, y será objeto de todas las acciones judiciales que correspondan."
            Case 10004
                Return "Este producto está licenciado."
            Case 10005
                Return "Tiene licencia para usar este productos hasta %d."
            Case 10006
                Return "Puede probar este programa por %n días hasta %d."
            Case 10007
                Return "Finalizó el períodod de prueba. Puede comprar una licencia en línea o puede desinstalar ete programa."
            Case 10008
                Return "La licencia previa está bloqueada."
            Case 10009
                Return "Código de desbloqueo: %s"
            Case 10010
                Return "Nueva clave: %s"
            Case 10011
                Return "Vieja clave: %s"
            Case 10100
                Return "Activar su licencia"
            Case 10101
                Return "¿Cómo activar su licencia?"
            Case 10102
                Return "Activar automáticamente en Internet"
            Case 10103
                Return "Manualmente porque no estoy conectado a Internet"
            Case 10110
                Return "Ingrese su nombre de usuario y clave"
            Case 10111
                Return "Usuario:"
            Case 10112
                Return "Clave:"
            Case 10150
                Return "Requerir o ingresar la clave de licencia"
            Case 10151
                Return "Requerir una clave de licencia"
            Case 10152
                Return "Ingresar la clave de su licencia"
            Case 10160
                Return "Envíe un email a registrations@ValneRio.com donde indique claramenteque quiere recibir una clave de licencia para %s1. " & vbCrLf & vbCrLf & "Si compró este producto en internet, por favor, incluya el número de transacción. " & vbCrLf & "Si compró este producto de otra manera, por favor, indique el usuario y clave que recibió." & vbCrLf & vbCrLf & "También incluya esta información: " & vbCrLf & "%s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "Responderemos lo más pronto posible." & vbCrLf & vbCrLf & "Puede copiar este mensaje en el portapapeles."
            Case 10170
                Return "Clave de licencia"
            Case 10171
                Return "Ingresar clave de licencia"
            Case 10172
                ' Inserts the Spanish Next caption, "Próximo", which GetButtonTextES returns for
                ' the "ES" code.
                Return "Ingresar la licencia que recibió y haga click sobre" & Me.GetButtonText("ES", "Next") & " para activarla."
            Case 10180
                Return "Su licencia ha sido activada."
            Case 10181
                Return "Clave inválida."
            Case 10182
                Return "Ocurrió un problema mientras se activaba su licencia. %s"
            Case 10190
                Return "Resultado"
            Case 10200
                Return "Desbloquear su licencia"
            Case 10201
                Return "ATENCION !"
            Case 10202
                Return "Solo se realiza el desbloqueo si quiere remover la clave de licencia de esta computadora " & vbCrLf & "y moverla a otra. " & vbCrLf & "Desbloquear desabilitará su clave de licencia en este sistema." & vbCrLf & vbCrLf & "¿Está seguro de querer desbloquear la clave de licencia en este sistema?"
            Case 10211
                Return "¿Cómo desactivar su licencia?"
            Case 10212
                Return "Desactivar automáticamente en internet"
            Case 10213
                Return "Manualmente porque no estoy conectado a Internet"
            Case 10260
                Return "Envíe un correo electrónico a registrations@ValneRio.com donde indique claramente que quiere desbloquear su licencia de %s1 en esta computadora. " & vbCrLf & vbCrLf & "Si compró este producto vía internet, por favor, incluya su nombre de usuario y clave. " & vbCrLf & "Si compró este producto de otra manera, por favor, comunique el nombre de usuario y clave que recibió." & vbCrLf & vbCrLf & "También incluya esta información: " & vbCrLf & "%s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "Responderemos lo más pronto posible." & vbCrLf & vbCrLf & "Puede copiar este mensaje en el portapapeles."
            Case 10280
                Return "Su licencia ha sido desactivada."
            Case 10282
                Return "Ocurrió un problema mientras se desactivaba su licencia. %s"
            Case 10300
                Return "Usted no tiene ningunos derechos administrativos. Por favor póngase en contacto con su administrador de sistema. "
            Case 10999
                Return "Error encontrado: %s"
            Case Else
                ' The Spanish notice uses "Número de mensaje" before the number. For 42 the result
                ' is "Número de mensaje 42 no definido!".
                Return "Número de mensaje " & MessageNumber & " no definido!"
        End Select
    End Function
    ''' <summary>
    ''' Spanish button captions. OK returns the fully capitalised "ACEPTAR", while the other
    ''' captions in this table are mixed case.
    ''' </summary>
    Private Function GetButtonTextES(ByVal Word As String) As String
        Word = UCase(Word)
        Select Case Word
            Case "OK"
                Return "ACEPTAR"
            Case "CANCEL"
                Return "Cancelar"
            Case "ACTIVATE"
                Return "Activar"
            Case "ORDER"
                Return "Ordenar"
            Case "UNLOCK"
                Return "Desbloquear"
            Case "PASTE"
                Return "Pegar"
            Case "NEXT"
                Return "Próximo"
            Case "COPY"
                Return "Copiar"
            Case Else
                Return "Número de mensaje" & Word & " no definido!"
        End Select
    End Function
    ''' <summary>
    ''' Danish message table, selected by the code "DK". It has the same ID set as the other
    ''' non-English tables, with mail-based manual instructions in 10160 and 10260 like the French
    ''' and Spanish tables.
    ''' </summary>
    Private Function GetMessageDK(ByVal MessageNumber As Double) As String
        Select Case MessageNumber
            Case 10000
                Return "Om %s"
            Case 10001
                Return "Version"
            Case 10002
                Return "Copyright © 1998-2014 ValneRio." & vbCrLf & "All rights reserved."
            Case 10003
                Return "Advarsel: Dette program er beskyttet af copyright loven og internationale traktater. Uautoriseret produktion eller distribution af dette program eller dele af det, er ikke tilladt og strafbart. Overtrædes licensbestemmelserne, kan dette medføre sagsanlæg, hvor det forsøges at opnå den maksimale  straf, der er mulig under gældende lov."
            Case 10004
                Return "Dette produkt er registeret."
            Case 10005
                Return "Du kan bruge dette program indtil %d."
            Case 10006
                Return "Du kan teste dette software i %n dage, indtil d. %d."
            Case 10007
                Return "Din prøve periode er over. Du kan vælge at købe en licens online eller fjerne dette program fra systemet."
            Case 10008
                Return "Den tidligere aktiveringsnøgle er deaktiveret."
            Case 10009
                Return "Deaktiveringsnøgle: %s"
            Case 10010
                Return "Ny komputer nøgle %s"
            Case 10011
                Return "Gammel komputer nøgle: %s"
            Case 10100
                Return "Aktiver din licens"
            Case 10101
                Return "Hvordan vil du aktiverer din licens?"
            Case 10102
                Return "Register automatisk via internettet."
            Case 10103
                Return "Jeg er ikke forbundet til internettet og ønsker at fortagen manuel aktivering."
            Case 10110
                Return "Indtast dit brugernavn og kodeord"
            Case 10111
                Return "Brugernavn:"
            Case 10112
                Return "Kodeord:"
            Case 10150
                Return "Anmod om eller indtast den aktiveringsnøgle du har modtaget"
            Case 10151
                Return "Anmod om en aktiveringsnøgle"
            Case 10152
                Return "Indtast din aktiveringsnøgle"
            Case 10160
                Return "Send en email til registrations@ValneRio.com hvor du tydelig indikerer at du ønsker at modtagen en aktiveringsnøgle til %s1. " & vbCrLf & vbCrLf & "Hvis du har købt produktet online via internettet, angiv venligst dit transaktionsnummer. " & vbCrLf & "Hvis du har købt dette produkt et andet sted angiv venligst det brugernavn og kodeord du har modtaget." & vbCrLf & vbCrLf & "Medtag også følgende informationer: " & vbCrLf & "%s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "Vi vil herefter vende tilbage hurtigst muligt." & vbCrLf & vbCrLf & "Du kan kopiere denne besked til udklipsholderen."
            Case 10170
                Return "Aktiverings nøgle"
            Case 10171
                Return "Indtast aktiverings nøgle"
            Case 10172
                ' The "DK" code brings in "Næste" from GetButtonTextDK, so the sentence reads "...
                ' og tryk Næste for at aktiverer programmet.".
                Return "Indtast den modtagede aktiveringsnøgle og tryk " & Me.GetButtonText("DK", "Next") & " for at aktiverer programmet."
            Case 10180
                Return "Dit program er nu aktiveret."
            Case 10181
                Return "Ugyldig nøgle."
            Case 10182
                Return "Der opstod et problem iforbindelse med aktiveringen af din licens. %s"
            Case 10190
                Return "Resultat"
            Case 10200
                Return "Deaktiver din registering"
            Case 10201
                Return "ADVARSEL !"
            Case 10202
                Return "Deaktiver kun hvis du ønsker at fjerne licensen fra denne komputer " & vbCrLf & "og flytte den til en anden komputer. " & vbCrLf & "Deaktivering vil fjerne den aktuelle licens på dette system." & vbCrLf & vbCrLf & "Er du sikker på at du vil deaktiverer licensen på dette system?"
            Case 10211
                Return "Hvordan vil du deaktivere din registering?"
            Case 10212
                Return "Deaktivering automatisk via internettet."
            Case 10213
                Return "Jeg er ikke forbundet til internettet og ønsker at gøre det manuelt."
            Case 10260
                Return "Send en email til registrations@ValneRio.com hvor du klart indikerer at du ønsker at deaktiverer din aktivering til %s1. " & vbCrLf & vbCrLf & "Hvis du har købt produktet online via internettet, angiv venligst dit transaktionsnummer. " & vbCrLf & "Hvis du har købt dette produkt et andet sted angiv, venligst det brugernavn og kodeord du har modtaget." & vbCrLf & vbCrLf & "Medtag også følgende informationer: " & vbCrLf & "%s2" & vbCrLf & "%s3" & vbCrLf & vbCrLf & "Vi vil herefter vende tilbage hurtigst muligt." & vbCrLf & vbCrLf & "Du kan kopiere denne besked til udklipsholderen."
            Case 10280
                Return "Din licens er deaktiveret."
            Case 10282
                Return "Der opstod et problem iforbindelse med deaktiveringen af din licens. %s"
            Case 10300
                ' Returns the same sentence as the English 10300 entry, so with the "DK" code this
                ' notice appears in English.
                Return "You have no administrative rights. Please contact your system administrator. "
            Case 10999
                Return "Der er opstået en fejl: %s"
            Case Else
                Return "Besked ID" & MessageNumber & " er ikke defineret!"
        End Select
    End Function
    ''' <summary>
    ''' Danish button captions. CANCEL maps to "Fortryd" and UNLOCK to "Deaktiver". Like every
    ''' button table it upper-cases Word first, so an unknown keyword is echoed in capitals inside
    ''' the Danish notice.
    ''' </summary>
    Private Function GetButtonTextDK(ByVal Word As String) As String
        Word = UCase(Word)
        Select Case Word
            Case "OK"
                Return "OK"
            Case "CANCEL"
                Return "Fortryd"
            Case "ACTIVATE"
                Return "Aktiver"
            Case "ORDER"
                Return "Bestil"
            Case "UNLOCK"
                Return "Deaktiver"
            Case "PASTE"
                Return "Indsæt"
            Case "NEXT"
                Return "Næste"
            Case "COPY"
                Return "Kopier"
            Case Else
                Return "Besked ID" & Word & " er ikke defineret!"
        End Select
    End Function
End Class
