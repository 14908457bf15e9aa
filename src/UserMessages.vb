''' <summary>
''' Holds the interface labels and user messages in Italian, German and English. Labels are filled
''' by LoadLabels; messages are looked up by GetString, whose language is the one set by the last
''' LoadLabels call.
''' </summary>
Public Class UserMessages

    ''' <summary>
    ''' Culture name set by LoadLabels. It stays Nothing until LoadLabels runs, and GetString then
    ''' falls through to English.
    ''' </summary>
    Private sCurrentCulture As String

    ''' <summary>
    ''' The three message arrays are parallel: the same index must hold the same message in every
    ''' language.
    ''' </summary>
    Private msgDeArray() As String
    ''' <summary>
    ''' Set once by New and never reassigned in this class. LoadLabels leaves all three arrays
    ''' alone, so switching language only changes which array GetString reads, not what the arrays
    ''' hold.
    ''' </summary>
    Private msgItArray() As String
    ''' <summary>
    ''' Worked example of the English fallback: after LoadLabels("fr-FR") or LoadLabels("en-US"),
    ''' GetString(18) reads msgEngArray(18) and returns "Saving succeded", exactly as stored.
    ''' </summary>
    Private msgEngArray() As String

    ''' <summary>
    ''' Each value is the index of its message in all three arrays. Changing a number or adding a
    ''' code means inserting the text at that same position in every array, or GetString returns the
    ''' wrong message.
    ''' </summary>
    Public Enum Codes
        ''' <summary>
        ''' Enum values widen to Integer, so a caller can pass a member straight to GetString. For
        ''' example, GetString(Codes.CHANGE_DONE) passes 10 and, after LoadLabels("de-DE"), returns
        ''' msgDeArray(10), "Zähler modifiziert".
        ''' </summary>
        OK = 0
        TX_SUCCESS = 1
        MISSING_DATA_FIELD = 2
        ''' <summary>
        ''' Codes 3 to 7 each name one bad or missing input. For example,
        ''' GetString(Codes.INVALID_MODBUS_ADR) passes 4 and, in English, returns "Invalid Modbus
        ''' address".
        ''' </summary>
        INVALID_ID = 3
        INVALID_MODBUS_ADR = 4
        NO_COUNTERS_IN_POLL = 5
        INVALID_C_FIELD = 6
        PRIMARY_ADR_NOT_SET = 7
        CONFIG_SUCCESS = 8
        ''' <summary>
        ''' DB_UPDATE_FAILURE (9) and FILE_NOT_FOUND (17) put the file name counters.xml inside the
        ''' message text in every language. Renaming that file means editing these two positions in
        ''' all three arrays.
        ''' </summary>
        DB_UPDATE_FAILURE = 9
        CHANGE_DONE = 10
        FILL_IN_ALL_FIELDS = 11
        ''' <summary>
        ''' Position 12 holds, in every language, a text about an interface name that is already in
        ''' the list. Nothing in the text says "alias", whatever the member name suggests.
        ''' </summary>
        ALIAS_ALREADY_IN_LIST = 12
        INTERFACE_ADDED = 13
        ''' <summary>
        ''' Every CONFIRM_ code (14, 21, 22, 26, 27, 29, 30) maps to a text that ends in a question
        ''' mark in all three languages. GetString only returns that text; it does not collect or
        ''' store an answer.
        ''' </summary>
        CONFIRM_REMOVE = 14
        ''' <summary>
        ''' At position 15 the English and Italian texts end with a trailing space ("List exported
        ''' to ", "Lista esportata in "). The stored text is an opening phrase, not a complete
        ''' sentence.
        ''' </summary>
        LIST_EXPORTED = 15
        LIST_IMPORTED = 16
        FILE_NOT_FOUND = 17
        SAVE_SUCCESS = 18
        SAVE_FAILURE = 19
        ''' <summary>
        ''' The numbers 1 and 3600 at position 20 exist only as text. Nothing in this class checks
        ''' that range, so changing the limits shown to the user means editing this string in all
        ''' three arrays.
        ''' </summary>
        INVALID_TIMEOUT = 20
        CONFIRM_INIT = 21
        CONFIRM_ENERGY_RESET = 22
        ''' <summary>
        ''' Positions 23 to 25 are three outcomes of starting storage. It started now, it will start
        ''' at the requested time, or it was not started because the stop time is less than or equal
        ''' to the start time.
        ''' </summary>
        STORAGE_STARTED = 23
        STORAGE_DELAYED = 24
        STORAGE_NOT_STARTED = 25
        CONFIRM_CHANGE_PROTOCOL = 26
        CONFIRM_CONFIG_PRODUCT = 27
        ''' <summary>
        ''' CHIP_SUCCESS (28) is a three-line text in every language. It says the protocol changed,
        ''' that the interface was removed from the database, and that it must be entered again with
        ''' the new protocol's settings.
        ''' </summary>
        CHIP_SUCCESS = 28
        CONFIRM_CHANGE_DATA_FORMAT = 29
        CONFIRM_WRITING = 30
        MISSING_INSTALL_FOLDER = 31
        ''' <summary>
        ''' FILE_OPENED, at 32, is the highest code that has a real message. Position 33 holds the
        ''' placeholder "Last" or "Ultimo" and can be reached only by passing the integer 33,
        ''' because Codes.LAST is 100.
        ''' </summary>
        FILE_OPENED = 32
        ''' <summary>
        ''' Unlike the other codes, LAST does not match an array position. Each array has 34 entries
        ''' (0 to 33, the last being "Last"), so GetString(LAST) throws IndexOutOfRangeException.
        ''' </summary>
        LAST = 100
    End Enum

    ''' <summary>
    ''' idMsg must be between 0 and 33. Any other value throws IndexOutOfRangeException instead of
    ''' returning a default text.
    ''' </summary>
    Public Function GetString(ByVal idMsg As Integer) As String
        With sCurrentCulture
            ' Only the exact strings "it-IT" and "de-DE" select Italian or German. Any other
            ' value, including Nothing before LoadLabels, returns English.
            Select Case sCurrentCulture
                ' Select Case compares strings using the project's Option Compare setting, which
                ' is Binary by default and therefore case-sensitive. Under that default, "it-it"
                ' or "IT-IT" falls to Case Else and returns English.
                Case "it-IT"
                    ' Example: after LoadLabels("it-IT"), GetString(Codes.INVALID_TIMEOUT) reads
                    ' msgItArray(20) and returns "Inserire un intervallo compreso tra 1 e 3600".
                    Return msgItArray(idMsg)
                Case "de-DE"
                    ' The parallel order makes the same idMsg carry the same meaning here.
                    ' GetString(3) returns "ID Schnittstelle ungültig", which matches "Invalid
                    ' interface ID" at the same index of the English array.
                    Return msgDeArray(idMsg)
                Case Else
                    ' Also reached when LoadLabels was given a neutral culture such as "it" or
                    ' "de", because only the full names that include the region match the two
                    ' cases above.
                    Return msgEngArray(idMsg)
            End Select
        End With
    End Function

    ''' <summary>
    ''' Builds only the message arrays. The label fields stay Nothing until LoadLabels is called.
    ''' </summary>
    Public Sub New()

        ' Order matters here: position N must be the text for Codes value N. Lines joined with & _
        ' form a single element, so a multi-line message still takes only one index.
        Me.msgDeArray = New String() {"Ok", _
                    "Steuerbefehl übertragen." & Chr(13) & "Zur Abbildung der Antwort das Bildschirmfenster Datenübertragung aufrufen.", _
                    "Datenfeld leer", _
                    "ID Schnittstelle ungültig", _
                    "Modbus-Adresse ungültig", _
                    "Wenigstens einen Zähler aus der Poll-Liste selektionieren", _
                    "Daten im Feld CI ungültig", _
                    "Hauptadresse nicht konfiguriert", _
                    "Konfiguration ausgeführt", _
                    "Aktualisierung Zählerarchiv (counters.xml) nicht möglich", _
                    "Zähler modifiziert", _
                    "Alle Felder müssen ausgefüllt werden", _
                    "Eine Schnittstelle mit diesem Namen ist in der Liste bereits vorhaben", _
                    "Schnittstelle hinzugefügt ", _
                    "Streichen der Schnittstelle bestätigen?", _
                    "Liste exportiert in", _
                    "Liste importiert ", _
                    "Datei counters.xml nicht gefunden!", _
                    "Speicherung ausgeführt", _
                    "Speicherung fehlgeschlagen", _
                    "Einen Wert zwischen 1 und 3600 eintragen", _
                    "Initialisierung der Schnittstelle bestätigen?", _
                    "Nullrücksetzung der Energiezähler bestätigen?", _
                    "Speichervorgang eingeleitet", _
                    "Speichervorgang wird zur gewünschten Uhrzeit ausgeführt ", _
                    "Speichervorgang konnte nicht eingeleitet werden. Stop time unter oder gleich Start time!", _
                    "ACHTUNG: NUR DIE ZU MODIFIZIERENDE SCHNITTSTELLE" & vbCrLf & _
                    " AN PC ANSCHLIESSEN!" & vbCrLf & _
                    "Protokollwechsel bestätigen?", _
                    "ACHTUNG: NUR DIE ZU KONFIGURIERENDE SCHNITTSTELLE" & vbCrLf & _
                    " AN PC ANSCHLIESSEN!" & vbCrLf & _
                    "Überttragung der Konfigurationsdaten bestätigen?", _
                    "Protokoll modifiziert." & vbCrLf & _
                    "Schnittstelle aus Database entfernt:" & vbCrLf & _
                    "Schnittstelle mit den Daten für das neue Protokoll neu eintragen.", _
                    "Wechsel des Datenübertragungsformats bestätigen?", _
                    "Schreiben des Verzeichnisses bestätigen?", _
                    "Installation folder not found. Install again the application", _
                    "Die Datei wird bereits von einem anderen Prozess verwendet", _
                    "Last"}

        ' Same order as the German array. Index 1 uses Chr(13), a bare carriage return, where the
        ' longer messages use vbCrLf.
        Me.msgItArray = New String() {"Ok", _
                    "Comando inviato." & Chr(13) & "Consultare la finestra comunicazione per visualizzare la risposta.", _
                    "Manca il contenuto del campo dati", _
                    "L'ID dell'interfaccia non è valido", _
                    "L'indirizzo Modbus non è valido", _
                    "Selezionare almeno un contatore dalla lista di poll", _
                    "Contenuto del campo CI non valido", _
                    "Indirizzo primario non configurato", _
                    "Configurazione eseguita", _
                    "Impossibile aggiornare l'archivio dei contatori (counters.xml)", _
                    "Contatore modificato", _
                    "Tutti i campi devono essere riempiti", _
                    "Un'interfaccia con questo nome è già in lista", _
                    "Interfaccia aggiunta", _
                    "Confermi l'eliminazione dell'interfaccia?", _
                    "Lista esportata in ", _
                    "Lista importata", _
                    "File counters.xml non trovato!", _
                    "Salvataggio riuscito", _
                    "Salvataggio fallito", _
                    "Inserire un intervallo compreso tra 1 e 3600", _
                    "Confermi l'inizializzazione dell'interfaccia?", _
                    "Confermi l'azzeramento dei contatori di energia?", _
                    "Storage avviato", _
                    "Lo storage verrà avviato all'ora richiesta", _
                    "Storage non avviato. Stop time minore o uguale allo Start time!", _
                    "ATTENZIONE: COLLEGA AL PC" & vbCrLf & _
                    "SOLO L'INTERFACCIA CHE INTENDI MODIFICARE!" & vbCrLf & _
                    "Confermi il cambio di protocollo?", _
                    "ATTENZIONE: COLLEGA AL PC" & vbCrLf & _
                    "SOLO L'INTERFACCIA CHE INTENDI CONFIGURARE!" & vbCrLf & _
                    "Confermi l'invio della configurazione?", _
                    "Protocollo modificato." & vbCrLf & _
                    "L'interfaccia è stata rimossa dal database:" & vbCrLf & _
                    "reinserirla con le impostazioni per il nuovo protocollo.", _
                    "Confermi il cambio del formato di trasmissione dei dati?", _
                    "Confermi la scrittura del registro?", _
                    "Cartella di installazione non trovata. Reinstallare l'applicazione.", _
                "Il file è già in uso da un altro processo", _
                    "Ultimo"}


        ' Same order as the other two arrays. Entries 26 and 27 each fold a warning and a
        ' confirmation question into one message.
        Me.msgEngArray = New String() {"Ok", _
                    "Command sent." & Chr(13) & "See the communication window for the response.", _
                    "Missing Data field content", _
                    "Invalid interface ID", _
                    "Invalid Modbus address", _
                    "Please select at least one counter from the poll list", _
                    "Invalid CI field content", _
                    "Primary address not set", _
                    "Configuration executed", _
                    "Counters archive update failure (counters.xml)", _
                    "Counter modified", _
                    "All the fields must be filled", _
                    "This interface name is already in the list", _
                    "Interface added", _
                    "Do you really want to remove the interface?", _
                    "List exported to ", _
                    "List imported", _
                    "File counters.xml not found!", _
                    "Saving succeded", _
                    "Saving failed", _
                    "Please enter an interval between 1 and 3600", _
                    "Do you really want to initialize the interface?", _
                    "Do you really want to reset the energy counters?", _
                    "Storage started", _
                    "The storage will be started at the requested time", _
                    "Storage not started. Stop time less or equal the start time!", _
                    "WARNING! PLEASE CONNECT TO THE PC" & vbCrLf & _
                    "ONLY THE INTERFACE YOU WANT TO APPLY THE CHANGE!" & vbCrLf & _
                    "Do you really want to change the communication protocol?", _
                    "WARNING! PLEASE CONNECT TO THE PC" & vbCrLf & _
                    "ONLY THE INTERFACE YOU WANT TO APPLY THE CHANGE!" & vbCrLf & _
                    "Do you really want to send the Modbus configuration?", _
                    "Protocol changed." & vbCrLf & _
                    "The interface has been removed from the internal database:" & vbCrLf & _
                    "please insert it again with the settings for the new protocol.", _
                    "Do you confirm the transmission data format changing?", _
                    "Do you confirm the registry writing?", _
                    "Installation folder not found. Install again the application", _
                "The file is already in use by another process", _
                    "Last"}

    End Sub

    ''' <summary>
    ''' Fills every label field for the given culture and records it for GetString. Call it before
    ''' reading any label, and again to switch language, since it overwrites all fields at once.
    ''' </summary>
    Public Sub LoadLabels(ByVal sLanguage As String)

        ' Must be set before the Select, because GetString reads this same field to pick its
        ' message array.
        sCurrentCulture = sLanguage

        With sCurrentCulture

            ' Every branch assigns the full set of label fields. A field added to only one branch
            ' would keep its earlier value, or Nothing, in the other languages.
            Select Case sCurrentCulture

                ' GetString tests the same two literals against this same field. So for any value
                ' passed as sLanguage, the labels set here and the messages GetString returns end
                ' up in the same language.
                Case "it-IT"

                    Title = "Rs485-Modbus Master"
                    lblNetwork = "Rete"
                    rbtnRs485 = "Rs485 Proprietaria"
                    tabCounters = "Contatori"
                    tabCommunication = "Comunicazione"
                    tabSettings = "Impostazioni"
                    boxStorage = "Archiviazione"
                    lblCounterList = "Lista strumenti"
                    lblAlias = "Alias"
                    boxManagement = "Gestione"
                    sSelect = "Seleziona"
                    sModbusAddress = "Indirizzo Modbus"
                    sCounterID = "ID contatore"

                    btnConfirm = "Conferma"
                    btnAdd = "Aggiungi"
                    btnCancel = "Annulla"
                    btnNew = "Nuovo"
                    btnRemove = "Elimina"
                    btnChange = "Cambia"
                    btnImport = "Importa"
                    btnExport = "Esporta"

                    lblProtocol = "Protocollo"
                    lblPollList = "Lista di poll"
                    lblCOMPort = "Porta COM"
                    lblCOMBaudRate = "Baud rate"
                    boxPCCom = "Porta di Comunicazione su PC"
                    btnDisplay = "Visualizza"
                    chkOneByOne = "Tutti (uno alla volta)"
                    ' lblCurCounter ends with a colon and a space in all three branches, so any
                    ' text placed straight after it is already separated from the label.
                    lblCurCounter = "Contatore: "
                    lblPollTimeout = "Intervallo di poll"

                    btnStart = "Avvia"
                    btnStop = "Arresta"
                    btnEnable = "Abilita"
                    btnDisable = "Disabilita"

                    ' These are only caption texts for the two separator choices. This class sets
                    ' no number format and does not record which separator is chosen.
                    rbtnComma = "Virgola"
                    rbtnDot = "Punto"
                    lblDecimal = "Separatore decimale"

                    lblStartStorage = "Ora di avvio"
                    lblStopStorage = "Ora di arresto"
                    ' The unit "(sec.)" is part of the label text in every branch. Showing the
                    ' storage interval in another unit therefore means changing the three strings
                    ' for lblStorageTimeout.
                    lblStorageTimeout = "Intervallo di salvataggio (sec.)"

                    boxAdvancedSettings = "Impostazioni avanzate"
                    ' In each language the three status strings share one prefix ("Stato: ",
                    ' "Status: ", "State: ") and differ only in the state word. A new state would
                    ' need a new field and a string in every branch.
                    sStorageActive = "Stato: ATTIVO"
                    sStorageInactive = "Stato: INATTIVO"
                    sStorageWaiting = "Stato: ATTESA"

                    chkActiveEnergy = "Energia attiva"
                    chkReactiveEnergy = "Energia reattiva"
                    lblParity = "Parità"

                    btnReset = "Azzera"
                    btnSend = "Invia"

                    ' The texts of these three group captions match the wording of messages 22, 26
                    ' and 27: resetting energy counters, the Modbus configuration, and changing
                    ' the interface protocol.
                    boxEnergy = "Azzera Contatori di Energia"
                    boxModbus = "Impostazioni Modbus del Contatore"
                    boxChip = "Cambia Protocollo Interfacce"

                    rbtnChipRs485 = "Cambia in Rs485"
                    rbtnChipModbus = "Cambia in Modbus"

                ' Only the exact string "de-DE" reaches this branch. A value such as "de-AT" or
                ' "de-CH" takes Case Else, which gives English labels here and, through GetString,
                ' English messages too.
                Case "de-DE"

                    Title = "Rs485-Modbus Master"
                    lblNetwork = "Netz"
                    rbtnRs485 = "eigene Rs485"
                    tabCounters = "Zähler"
                    tabCommunication = "Datenübertragung"
                    tabSettings = "Einstellungen"
                    boxStorage = "Archivierung"
                    lblCounterList = "Liste der Meßinstrumente"
                    lblAlias = "Alias"
                    boxManagement = "Verwaltung"
                    sSelect = "Bitte wählen..."
                    sModbusAddress = "Modbus-Adresse"
                    sCounterID = "ID Zähler"

                    btnConfirm = "Bestätigen "
                    btnAdd = "Hinzufügen"
                    btnCancel = "Annullieren"
                    btnNew = "Neu"
                    btnRemove = "Eliminieren"
                    btnChange = "Wechseln"
                    btnImport = "Importieren"
                    btnExport = "Exportieren"

                    lblProtocol = "Protokoll"
                    lblPollList = "Poll-Liste"
                    lblCOMPort = "COM-Port"
                    lblCOMBaudRate = "Baudrate"
                    boxPCCom = "Port zur Datenübertragung an PC"
                    btnDisplay = "Abbilden"
                    chkOneByOne = "alle (einzeln)"
                    lblCurCounter = "Zähler: "
                    lblPollTimeout = "Poll-Intervall"

                    btnStart = "Start"
                    btnStop = "Stop"
                    btnEnable = "Freigabe"
                    btnDisable = "Sperren"

                    rbtnComma = "Komma"
                    rbtnDot = "Punkt"
                    lblDecimal = "Kommastelle"

                    lblStartStorage = "Uhrzeit Start"
                    lblStopStorage = "Uhrzeit Stopp"
                    lblStorageTimeout = "Speicherintervall (sec.)"

                    boxAdvancedSettings = "Erweiterte Einstellungen"
                    sStorageActive = "Status: AKTIV"
                    sStorageInactive = "Status: INAKTIV"
                    sStorageWaiting = "Status: WARTEN"

                    chkActiveEnergy = "Wirkenergie"
                    chkReactiveEnergy = "Blindenergie"
                    lblParity = "Parität"

                    btnReset = "Rücksetzen"
                    btnSend = "Übertragen"

                    ' The German group captions are assigned in the same order as in the Italian
                    ' branch. Comparing the branches line by line is the quickest way to confirm
                    ' that each one sets the same fields.
                    boxEnergy = "Rücksetzen Messgerät"
                    boxModbus = "Konfiguration Modbus Modul"
                    boxChip = "Wechseln Schnittstellenprotokoll "

                    rbtnChipRs485 = "Wechseln auf Rs485"
                    rbtnChipModbus = "Wechseln auf Modbus"

                ' Default branch: any culture other than "it-IT" or "de-DE" gets English labels.
                Case Else

                    ' Nothing also lands here. LoadLabels(Nothing) stores Nothing, which matches
                    ' neither literal, and this branch still assigns every label field, so no
                    ' label is left as Nothing after that call.
                    Title = "Rs485-Modbus Master"
                    lblNetwork = "Network"
                    rbtnRs485 = "Rs485 Proprietary"
                    tabCounters = "Counters"
                    tabCommunication = "Communication"
                    tabSettings = "Settings"
                    boxStorage = "Storage"
                    lblCounterList = "Counters List"
                    lblAlias = "Alias name"
                    boxManagement = "Management"
                    sSelect = "Select"
                    sModbusAddress = "Modbus Address"
                    sCounterID = "Counter ID"

                    btnConfirm = "Confirm"
                    btnAdd = "Add"
                    btnCancel = "Cancel"
                    btnNew = "New"
                    btnRemove = "Remove"
                    btnChange = "Change"
                    btnImport = "Import"
                    btnExport = "Export"

                    lblProtocol = "Protocol"
                    lblPollList = "Poll list"
                    lblCOMPort = "COM Port"
                    lblCOMBaudRate = "Baud rate"
                    boxPCCom = "PC Communication Port"
                    btnDisplay = "Display"
                    chkOneByOne = "All (one by one)"
                    lblCurCounter = "Counter: "
                    ' lblPollTimeout is assigned in every branch, like the other fields in this
                    ' group. Adding a field to this branch alone would leave it Nothing when the
                    ' language is Italian or German.
                    lblPollTimeout = "Polling Timeout"

                    btnStart = "Start"
                    btnStop = "Stop"
                    btnEnable = "Enable"
                    btnDisable = "Disable"

                    rbtnComma = "Comma"
                    rbtnDot = "Dot"
                    lblDecimal = "Decimal separator"

                    lblStartStorage = "Start time"
                    lblStopStorage = "Stop time"
                    lblStorageTimeout = "Storage time (sec.)"

                    boxAdvancedSettings = "Advanced settings"
                    sStorageActive = "State: ACTIVE"
                    sStorageInactive = "State: INACTIVE"
                    sStorageWaiting = "State: WAITING"

                    chkActiveEnergy = "Active energy"
                    chkReactiveEnergy = "reactive energy"
                    lblParity = "Parity"

                    btnReset = "Reset"
                    btnSend = "Send"

                    ' The English branch assigns the same 54 label fields as the Italian and
                    ' German branches, with boxEnergy, boxModbus and boxChip set together near the
                    ' end.
                    boxEnergy = "Reset Energy Counters"
                    boxModbus = "Counter Modbus Settings"
                    boxChip = "Change Interface Protocol"

                    rbtnChipRs485 = "Change to Rs485"
                    rbtnChipModbus = "Change to Modbus"

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Public label fields hold Nothing until the first LoadLabels call. Title is the same text in
    ''' all three languages.
    ''' </summary>
    Public Title As String
    'Labels for Tab page 1
    Public lblNetwork As String
    ''' <summary>
    ''' These are public fields, not properties. Code holding the instance can overwrite any label,
    ''' and the next LoadLabels call replaces that change with the text for the chosen culture.
    ''' </summary>
    Public rbtnRs485 As String
    Public tabCounters As String
    Public tabCommunication As String
    Public tabSettings As String

    Public boxStorage As String
    Public lblCounterList As String
    Public lblAlias As String

    Public boxManagement As String
    Public sSelect As String
    Public sModbusAddress As String
    Public sCounterID As String
    Public btnConfirm As String
    Public btnAdd As String
    Public btnCancel As String
    Public btnNew As String
    Public btnRemove As String
    Public btnChange As String
    Public btnImport As String
    Public btnExport As String

    'Labels for Tab page 2
    Public lblProtocol As String
    ''' <summary>
    ''' Plain strings with no link to any control. Reading one before LoadLabels gives Nothing, and
    ''' reading it after a later LoadLabels call gives the newer language.
    ''' </summary>
    Public lblPollList As String
    Public lblCOMPort As String
    Public lblCOMBaudRate As String
    Public boxPCCom As String

    Public btnDisplay As String
    Public lblCurCounter As String
    Public lblPollTimeout As String
    ''' <summary>
    ''' chkOneByOne is declared after lblPollTimeout here but assigned before it in LoadLabels. The
    ''' order of declaration and the order of assignment do not depend on each other.
    ''' </summary>
    Public chkOneByOne As String
    Public btnStart As String
    Public btnStop As String
    Public btnEnable As String
    Public btnDisable As String

    'Labels for Tab page Settings
    Public rbtnComma As String
    Public rbtnDot As String
    Public lblDecimal As String
    Public lblStartStorage As String
    Public lblStopStorage As String
    Public lblStorageTimeout As String

    Public boxAdvancedSettings As String
    ''' <summary>
    ''' boxModbus is declared in the settings group, while LoadLabels assigns it next to boxEnergy
    ''' and boxChip. Every branch sets it, so its position in the declarations has no effect.
    ''' </summary>
    Public boxModbus As String
    Public sStorageActive As String
    Public sStorageInactive As String
    Public sStorageWaiting As String
    ''' <summary>
    ''' chkActiveEnergy and chkReactiveEnergy receive one caption each per language. Nothing in this
    ''' class stores whether either option is selected.
    ''' </summary>
    Public chkActiveEnergy As String
    Public chkReactiveEnergy As String
    Public lblParity As String
    Public btnReset As String
    Public btnSend As String
    Public boxEnergy As String
    Public boxChip As String
    Public rbtnChipRs485 As String
    ''' <summary>
    ''' The last label field. A new field needs a declaration here and an assignment in all three
    ''' LoadLabels branches, so that every language fills it and nothing stays from the previous
    ''' call.
    ''' </summary>
    Public rbtnChipModbus As String

End Class
