Imports System.Data.Odbc


''' <summary>
''' Builds, decodes and checks licence keys that tie a feature set to the last four hex digits of a
''' network adapter's physical address, then stores the keys in a tRunTime table through
''' commonFunc's ODBC connection. There are two key families: OEE keys carry a resource count and a
''' states count, and NRG keys carry a meter count instead. Both families also carry a start date, a
''' number of validity days, an integer parameter and a four-character string parameter. All numeric
''' values are held as strings and compared through Visual Basic's implicit string-to-number
''' conversion.
''' </summary>
Public Class cLicenza
    '----------
    Public Const LUNGHEZZA_CHIAVE_HW As Int16 = 10
    ''' <summary>
    ''' OEE licence key length: 25 interleaved value characters plus a two-digit checksum. Crypt
    ''' maps one character to one character, so the encrypted key has the same length as the plain
    ''' string.
    ''' </summary>
    Public Const LUNGHEZZA_CHIAVE_LICENZA As Int16 = 27
    ''' <summary>
    ''' Matches the length GetRuntimeLicense produces: the 27 characters of an OEE key plus 10
    ''' timestamp digits (9 + 5 + 9 + 5 + 5 + 2 + 2 = 37).
    ''' </summary>
    Public Const LUNGHEZZA_CHIAVE_LICENZA_DB As Int16 = 37
    ''' <summary>
    ''' NRG licence key length: 24 interleaved value characters plus a two-digit checksum. It is one
    ''' less than the OEE length because the single four-digit meter count replaces the two-digit
    ''' OEE count and the three-digit states count.
    ''' </summary>
    Public Const LUNGHEZZA_CHIAVE_LICENZA_NRG As Int16 = 26
    ''' <summary>
    ''' Matches the length GetNRGRuntimeLicense produces: 26 NRG key characters plus 10 timestamp
    ''' digits.
    ''' </summary>
    Public Const LUNGHEZZA_CHIAVE_LICENZA_DB_NRG As Int16 = 36
    '----------
    Public Declare Function CheckValidLicense Lib ".\OEEHelper.dll" Alias "_CheckValidLicense@0" () As Boolean

    ''' <summary>
    ''' Date parts are kept as text. After parsing, _anno holds four digits because the parser
    ''' prepends "20" to the two stored digits.
    ''' </summary>
    Private _anno As String = ""
    Private _mese As String = ""
    Private _giorno As String = ""
    ''' <summary>
    ''' A value of -1 means no expiry. The key builders encode it as the three characters "-01",
    ''' which still compare equal to -1 numerically.
    ''' </summary>
    Private _gg_validita As String = ""
    Private _num_OEE As String = ""
    Private _num_stati As String = ""
    Private _num_Meter As String = ""
    ''' <summary>
    ''' Encrypted hardware key typed in by the user. It is only decoded by CheckChiaveHW.
    ''' </summary>
    Private _chiave_hw As String = ""
    ''' <summary>
    ''' Last four hex digits of an adapter address. The key builders need at least four characters
    ''' here, because they read positions 0 to 3 directly without padding.
    ''' </summary>
    Private _mac_addr As String = ""

    ''' <summary>
    ''' An empty string is allowed. The key builders pad it to "000", and a parsed key always yields
    ''' three characters.
    ''' </summary>
    Private _parametroINT As String = ""
    Private _parametroSTR As String = ""

    ''' <summary>
    ''' Starts out True, so a class that has never been given a hardware key reports it as valid.
    ''' </summary>
    Private _chiaveHWValida As Boolean = True

    ''' <summary>
    ''' Filled only by CheckLicenseAlwaysWrite and exposed through CheckLicenseStatus.
    ''' </summary>
    Private _checkLicStatus As enCheckLicResult

    ''' <summary>
    ''' Passed to commonFunc.OpenConn before every database read or write in this class.
    ''' </summary>
    Private _ConnectionString As String

    ''' <summary>
    ''' Outcome of CheckLicenseAlwaysWrite. crNotSet is an internal "not decided yet" marker, and
    ''' the first failing check replaces it.
    ''' </summary>
    Public Enum enCheckLicResult
        crValid = 0
        crExpired = 1
        crNotPresent = 2
        crNoMovicon = 3
        crNotValid = 4
        crOutOfOEE = 5
        crOutOfStates = 6
        crNotSet = 7
        crOutOfMeters = 8
    End Enum

    Public Property Anno() As String
        'Valori da inserire nella chiave licenza
        Get
            ' GetLicenseKEY and the runtime builders read characters 2 and 3 of this value, so the
            ' year must be given with four digits. For example, with "2025" the key stores "2" and
            ' "5".
            Anno = _anno
        End Get
        Set(ByVal Value As String)
            _anno = Value
        End Set
    End Property

    Public Property Mese() As String
        Get
            Mese = _mese
        End Get
        Set(ByVal Value As String)
            _mese = Value
        End Set
    End Property

    Public Property Giorno() As String
        Get
            Giorno = _giorno
        End Get
        Set(ByVal Value As String)
            _giorno = Value
        End Set
    End Property

    Public Property GiorniValidita() As String
        Get
            GiorniValidita = _gg_validita
        End Get
        Set(ByVal Value As String)
            _gg_validita = Value
        End Set
    End Property

    Public Property NumeroOEE() As String
        Get
            NumeroOEE = _num_OEE
        End Get
        Set(ByVal Value As String)
            _num_OEE = Value
        End Set
    End Property

    Public Property NumeroStati() As String
        Get
            NumeroStati = _num_stati
        End Get
        Set(ByVal Value As String)
            _num_stati = Value
        End Set
    End Property


    Public Property NumeroMeter() As String
        Get
            NumeroMeter = _num_Meter
        End Get
        Set(ByVal Value As String)
            _num_Meter = Value
        End Set
    End Property

    Public WriteOnly Property ChiaveHW() As String
        'pseudonimo del MAC address 
        Set(ByVal Value As String)
            ' Setting the hardware key decodes it at once, so it overwrites MacAddr with the
            ' decoded digits, or with "" if the key is invalid. Set MacAddr after this if an
            ' explicit value is wanted.
            _chiave_hw = Value
            CheckChiaveHW()
        End Set
    End Property

    Public Property MacAddr() As String
        'Mac Address presente nella chiave licenza
        Get
            MacAddr = _mac_addr
        End Get
        Set(ByVal Value As String)
            _mac_addr = Value
        End Set
    End Property

    Public Property ParametroINT() As Integer
        'parametro intero generico presente nella chiave licenza, utilizzabile per
        'impostare una qualsivoglia variabile da cui far dipendere le altre funzionalità
        'del software
        Get
            ' Converts the stored text on every read. A parsed key gives three digits, such as
            ' "007", which reads as 7.
            ParametroINT = CInt(_parametroINT)
        End Get
        Set(ByVal Value As Integer)
            _parametroINT = CStr(Value)
        End Set
    End Property

    Public Property ParametroSTR() As String
        'parametro stringa generico presente nella chiave licenza, utilizzabile per
        'impostare una qualsivoglia variabile da cui far dipendere le altre funzionalità
        'del software
        Get
            ParametroSTR = _parametroSTR
        End Get
        Set(ByVal Value As String)
            _parametroSTR = Value
        End Set
    End Property

    Public Property ChiaveHWValida() As Boolean
        Get
            ChiaveHWValida = _chiaveHWValida
        End Get
        Set(ByVal Value As Boolean)
            _chiaveHWValida = Value
        End Set
    End Property

    Public ReadOnly Property CheckLicenseStatus() As enCheckLicResult
        Get
            ' Holds crNotSet or the result of the most recent CheckLicenseAlwaysWrite run. A new
            ' instance holds crValid, the enum's zero value, until the first check runs.
            CheckLicenseStatus = _checkLicStatus
        End Get
    End Property

    Public WriteOnly Property ConnectionString() As String
        'Necessaria per la lettura della chiave runtime
        Set(ByVal Value As String)
            _ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns either the encrypted key or an Italian error message. Callers can tell them apart by
    ''' length, since a real key is always LUNGHEZZA_CHIAVE_LICENZA characters. The method pads the
    ''' fields in place, so the properties read back in their padded form afterwards.
    ''' </summary>
    Public Function GetLicenseKEY() As String
        'Crea la chiave licenza con i valori assegnati alle property
        Dim CheckSumStr As String
        Dim StrLicenza As String = ""
        'verifica parametri
        If Not IsNumeric(_gg_validita) Then Return "Errore giorni validità licenza"
        ' String-to-number comparisons: "0" or "-5" are rejected, while any positive value or
        ' exactly -1 (unlimited) passes.
        If _gg_validita < 1 And _gg_validita <> -1 Then Return "Errore giorni validità licenza"
        If Not IsNumeric(_num_OEE) Then Return "Errore numero massimo OEE"
        If _num_OEE < 1 And _num_OEE <> -1 Then Return "Errore numero massimo OEE"
        If Not IsNumeric(_num_stati) Then Return "Errore numero massimo stati"
        If _num_stati < 1 And _num_stati <> -1 Then Return "Errore numero massimo stati"
        ' A MAC fragment must have been supplied beforehand, either through MacAddr, through
        ' ChiaveHW, or as a side effect of GetHardwareKEY.
        If _mac_addr = "" Then Return "Inserire la chiave hardware"
        ' The integer parameter is optional. It is only checked for being numeric when it is
        ' present.
        If _parametroINT <> "" Then If Not IsNumeric(_parametroINT) Then Return "Errore parametro numerico"

        ' ok le variabili sono numeriche
        ' quindi le estendo a numeri di due cifre
        _giorno = _giorno.PadLeft(2).Replace(" ", "0")
        _mese = _mese.PadLeft(2).Replace(" ", "0")
        ' PadLeft(2) only pads one-digit years. A four-digit year passes through unchanged, which
        ' the later Substring(2) and Substring(3) calls need.
        _anno = _anno.PadLeft(2).Replace(" ", "0")
        ' "-1" is rewritten as "-01" so that it fills the same three key slots as a padded count
        ' such as "030".
        If _gg_validita = -1 Then
            _gg_validita = "-01"
        Else
            _gg_validita = _gg_validita.PadLeft(3).Replace(" ", "0")
        End If
        _num_OEE = _num_OEE.PadLeft(2).Replace(" ", "0")
        If _num_stati = -1 Then
            _num_stati = "-01"
        Else
            _num_stati = _num_stati.PadLeft(3).Replace(" ", "0")
        End If
        ' An empty parameter becomes "000", and "7" becomes "007". Values longer than three digits
        ' lose their extra digits, because only indices 0 to 2 are copied.
        _parametroINT = _parametroINT.PadLeft(3).Replace(" ", "0")
        ' Padding to the right with spaces guarantees four characters. Longer strings are cut to
        ' four by the Substring calls below, and any spaces are kept in the key.
        _parametroSTR = ParametroSTR.PadRight(4)


        ' Plain layout, 25 characters. Indices 0-8 hold the first character of day, month, year
        ' (its third digit), validity, OEE, states, MAC, integer parameter and string parameter.
        ' Indices 9-17 hold the second character of each. Indices 18-22 hold the third character
        ' of validity, states, MAC, integer parameter and string parameter. Indices 23-24 hold the
        ' fourth character of MAC and string parameter. ParseOEELicense reads the same positions.
        StrLicenza &= _giorno.Trim.Substring(0, 1)
        StrLicenza &= _mese.Trim.Substring(0, 1)
        StrLicenza &= _anno.Trim.Substring(2, 1)

        StrLicenza &= _gg_validita.Trim.Substring(0, 1)
        StrLicenza &= _num_OEE.Trim.Substring(0, 1)
        StrLicenza &= _num_stati.Trim.Substring(0, 1)
        StrLicenza &= _mac_addr.Substring(0, 1)
        StrLicenza &= _parametroINT.Trim.Substring(0, 1)
        StrLicenza &= _parametroSTR.Substring(0, 1)

        StrLicenza &= _giorno.Trim.Substring(1, 1)
        StrLicenza &= _mese.Trim.Substring(1, 1)
        StrLicenza &= _anno.Trim.Substring(3, 1)

        StrLicenza &= _gg_validita.Trim.Substring(1, 1)
        StrLicenza &= _num_OEE.Trim.Substring(1, 1)
        StrLicenza &= _num_stati.Trim.Substring(1, 1)
        StrLicenza &= _mac_addr.Substring(1, 1)
        StrLicenza &= _parametroINT.Trim.Substring(1, 1)
        StrLicenza &= _parametroSTR.Substring(1, 1)

        ' Third group: only the fields that are three or more characters long take part.
        StrLicenza &= _gg_validita.Trim.Substring(2, 1)
        StrLicenza &= _num_stati.Trim.Substring(2, 1)
        StrLicenza &= _mac_addr.Substring(2, 1)
        StrLicenza &= _parametroINT.Trim.Substring(2, 1)
        StrLicenza &= _parametroSTR.Substring(2, 1)

        StrLicenza &= _mac_addr.Substring(3, 1)
        StrLicenza &= _parametroSTR.Substring(3, 1)

        ' The checksum is computed on the plain text and appended before encryption.
        ' ParseOEELicense decrypts first and then recomputes the checksum over indices 0-24.
        CheckSumStr = MakeCheckSum(StrLicenza)
        StrLicenza &= CheckSumStr.Substring(0, 1)
        StrLicenza &= CheckSumStr.Substring(1, 1)

        ' Crypt keeps the length, so the result is 27 characters.
        GetLicenseKEY = Crypt(StrLicenza)
    End Function

    ''' <summary>
    ''' Same procedure as GetLicenseKEY, but with the four-digit meter count in place of the OEE and
    ''' states counts. This gives a 24-character plain layout that matches ParseNRGLicense.
    ''' </summary>
    Public Function GetNRGLicenseKEY() As String
        'Crea la chiave licenza con i valori assegnati alle property
        Dim CheckSumStr As String
        Dim StrLicenza As String = ""

        'verifica parametri

        If Not IsNumeric(_gg_validita) Then Return "Errore giorni validità licenza"
        If _gg_validita < 1 And _gg_validita <> -1 Then Return "Errore giorni validità licenza"
        If Not IsNumeric(_num_Meter) Then Return "Errore numero massimo Meter"
        If _num_Meter < 1 And _num_Meter <> -1 Then Return "Errore numero massimo Meter"
        If _mac_addr = "" Then Return "Inserire la chiave hardware"
        If _parametroINT <> "" Then If Not IsNumeric(_parametroINT) Then Return "Errore parametro numerico"

        ' ok le variabili sono numeriche
        ' quindi le estendo a numeri di due cifre
        _giorno = _giorno.PadLeft(2).Replace(" ", "0")
        _mese = _mese.PadLeft(2).Replace(" ", "0")
        _anno = _anno.PadLeft(2).Replace(" ", "0")
        If _gg_validita = -1 Then
            _gg_validita = "-01"
        Else
            _gg_validita = _gg_validita.PadLeft(3).Replace(" ", "0")
        End If
        ' -1 becomes "-001" so that it fills the four meter slots. For example, 50 becomes "0050".
        If _num_Meter = -1 Then
            _num_Meter = "-001"
        Else
            _num_Meter = _num_Meter.PadLeft(4).Replace(" ", "0")
        End If

        _parametroINT = _parametroINT.PadLeft(3).Replace(" ", "0")
        _parametroSTR = ParametroSTR.PadRight(4)

        ' NRG layout: indices 0-7 hold the first character of day, month, year, validity, meter,
        ' MAC, integer parameter and string parameter. Indices 8-15 hold their second characters.
        ' Indices 16-20 hold the third character of validity, meter, MAC, integer parameter and
        ' string parameter. Indices 21-23 hold the fourth character of meter, MAC and string
        ' parameter. Indices 24-25 hold the checksum.
        StrLicenza &= _giorno.Trim.Substring(0, 1)
        StrLicenza &= _mese.Trim.Substring(0, 1)
        StrLicenza &= _anno.Trim.Substring(2, 1)

        StrLicenza &= _gg_validita.Trim.Substring(0, 1)
        StrLicenza &= _num_Meter.Trim.Substring(0, 1)
        StrLicenza &= _mac_addr.Substring(0, 1)
        StrLicenza &= _parametroINT.Trim.Substring(0, 1)
        StrLicenza &= _parametroSTR.Substring(0, 1)

        StrLicenza &= _giorno.Trim.Substring(1, 1)
        StrLicenza &= _mese.Trim.Substring(1, 1)
        StrLicenza &= _anno.Trim.Substring(3, 1)

        StrLicenza &= _gg_validita.Trim.Substring(1, 1)
        StrLicenza &= _num_Meter.Trim.Substring(1, 1)
        StrLicenza &= _mac_addr.Substring(1, 1)
        StrLicenza &= _parametroINT.Trim.Substring(1, 1)
        StrLicenza &= _parametroSTR.Substring(1, 1)

        StrLicenza &= _gg_validita.Trim.Substring(2, 1)
        StrLicenza &= _num_Meter.Trim.Substring(2, 1)
        StrLicenza &= _mac_addr.Substring(2, 1)
        StrLicenza &= _parametroINT.Trim.Substring(2, 1)
        StrLicenza &= _parametroSTR.Substring(2, 1)

        ' Only meter, MAC and string parameter have a fourth character.
        StrLicenza &= _num_Meter.Trim.Substring(3, 1)
        StrLicenza &= _mac_addr.Substring(3, 1)
        StrLicenza &= _parametroSTR.Substring(3, 1)

        CheckSumStr = MakeCheckSum(StrLicenza)
        StrLicenza &= CheckSumStr.Substring(0, 1)
        StrLicenza &= CheckSumStr.Substring(1, 1)

        GetNRGLicenseKEY = Crypt(StrLicenza)
    End Function

    ''' <summary>
    ''' Runs the checks in order while the status is still crNotSet, so the first failure wins:
    ''' external licence, stored key S, decoding and MAC match, expiry, then the usage counts. In
    ''' every case that finishes without an exception, it writes a freshly built runtime key R to
    ''' the same schema. If an exception occurs, the status stays at whatever it held at that moment
    ''' and nothing is written.
    ''' </summary>
    Public Sub CheckLicenseAlwaysWrite(Optional isOEELicense As Boolean = True)
        Dim tmpdat As Date
        Dim A As String = ""
        ' Marks the status as undecided. Every later step runs only while this marker is still in
        ' place.
        _checkLicStatus = enCheckLicResult.crNotSet
        Try
            If Not MoviconLicensePresent() Then _checkLicStatus = enCheckLicResult.crNoMovicon
            ' OEE licences live in the "trk2" schema and NRG licences in "DID". Both are read from
            ' the S column of tRunTime.
            If _checkLicStatus = enCheckLicResult.crNotSet Then A = LeggiLicenzaStatica(IIf(isOEELicense, "trk2", "DID"))
            If _checkLicStatus = enCheckLicResult.crNotSet AndAlso A = "" Then _checkLicStatus = enCheckLicResult.crNotPresent
            If _checkLicStatus = enCheckLicResult.crNotSet Then
                If isOEELicense Then
                    ' A non-zero parse code (1 length, 2 checksum, 3 MAC not on this machine)
                    ' gives crNotValid. An empty key was already turned into crNotPresent, so code
                    ' 0 here always means a decoded key.
                    If ParseOEELicense(A) > 0 Then _checkLicStatus = enCheckLicResult.crNotValid
                Else
                    If ParseNRGLicense(A) > 0 Then _checkLicStatus = enCheckLicResult.crNotValid
                End If
            End If

            If _checkLicStatus = enCheckLicResult.crNotSet Then
                If _gg_validita <> -1 Then
                    ' The start is a default Date plus offsets. For year Y, month "03", day "15"
                    ' and validity "030", the result is 15 March of Y plus 30 days, which is 14
                    ' April of Y. The status becomes crExpired once that moment is earlier than
                    ' Now.
                    tmpdat = tmpdat.AddYears(_anno - 1)
                    tmpdat = tmpdat.AddMonths(_mese - 1)
                    tmpdat = tmpdat.AddDays(_giorno - 1)
                    tmpdat = tmpdat.AddDays(_gg_validita)
                    If tmpdat < Now Then
                        _checkLicStatus = enCheckLicResult.crExpired
                    End If
                End If
            End If
            If isOEELicense Then
                If _checkLicStatus = enCheckLicResult.crNotSet Then
                    If _num_OEE <> -1 Then
                        ' Counts are compared against the limits numerically through implicit
                        ' conversion, so a stored "05" allows up to 5 active resources.
                        If GetNumOEEAttivi() > _num_OEE Then _checkLicStatus = enCheckLicResult.crOutOfOEE
                    End If
                End If
                If _checkLicStatus = enCheckLicResult.crNotSet Then
                    If _num_stati <> -1 Then
                        ' The states limit applies to the largest per-resource count returned by
                        ' GetNumStatiAttivi, not to a total across resources.
                        If GetNumStatiAttivi() > _num_stati Then _checkLicStatus = enCheckLicResult.crOutOfStates
                    End If
                End If

            Else
                If _checkLicStatus = enCheckLicResult.crNotSet Then
                    If _num_Meter <> -1 Then
                        ' The meter count comes from the DID instruments table, which is separate
                        ' from the OEE resource table.
                        If GetNumMeterAttivi() > _num_Meter Then _checkLicStatus = enCheckLicResult.crOutOfMeters
                    End If
                End If
            End If


            If _checkLicStatus = enCheckLicResult.crNotSet Then
                ' Reached only when no check set a failure status.
                _checkLicStatus = enCheckLicResult.crValid
            Else
                ' On any failure, the fields are replaced with today's date, one validity day, the
                ' largest counts the key slots can hold and the placeholder MAC "ABCD". The
                ' runtime key written below is then built from these values instead of the decoded
                ' ones.
                _anno = Year(Today)
                _mese = Month(Today)
                _giorno = Day(Today)
                _gg_validita = 1
                If isOEELicense Then
                    _num_OEE = 99
                    _num_stati = 999
                Else
                    _num_Meter = 9999
                End If
                _mac_addr = "ABCD"
            End If

            ' Runs whether the licence is valid or not. If the builder fails validation, its error
            ' text is stored in R instead of a key.
            If isOEELicense Then
                ScriviLicenzaRunTime(GetRuntimeLicense, "trk2")
            Else
                ScriviLicenzaRunTime(GetNRGRuntimeLicense, "DID")
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Side effect: this also sets _mac_addr to the four digits it encodes, so a following
    ''' GetLicenseKEY call on the same instance uses this machine's address.
    ''' </summary>
    Public Function GetHardwareKEY() As String
        'Crea la chiave hardware basandosi sul MAC ADDRESS della scheda ethernet
        '(utilizza solo gli ultimi 4 caratteri)
        Dim CheckSumStr As String
        Dim StrHW As String = ""
        Dim wmac As String

        wmac = GetMacAddress()

        ' PhysicalAddress.ToString gives 12 hex digits with no separators. Indices 8-11 are the
        ' last two bytes.
        _mac_addr = wmac.Substring(8, 4)

        ' Fixed letters occupy the even positions and the MAC digits the odd positions 1, 3, 5 and
        ' 7, which is where CheckChiaveHW reads them back.
        StrHW &= "D"
        StrHW &= _mac_addr.Substring(0, 1)
        StrHW &= "I"
        StrHW &= _mac_addr.Substring(1, 1)
        StrHW &= "D"
        StrHW &= _mac_addr.Substring(2, 1)
        StrHW &= "E"
        StrHW &= _mac_addr.Substring(3, 1)

        ' Eight plain characters plus the two checksum digits give LUNGHEZZA_CHIAVE_HW.
        CheckSumStr = MakeCheckSum(StrHW)
        StrHW &= CheckSumStr.Substring(0, 1)
        StrHW &= CheckSumStr.Substring(1, 1)

        GetHardwareKEY = Crypt(StrHW)
    End Function

    ''' <summary>
    ''' Return codes are 0 for a valid key or an empty key, 1 for the wrong length, 2 for a checksum
    ''' mismatch and 3 when no local adapter ends in the encoded four digits. The decoded values are
    ''' left in the fields for the caller to read.
    ''' </summary>
    Public Function ParseOEELicense(ByVal key As String) As Integer
        Dim CheckSumStr As String
        Dim StrLicenza As String

        ' Clearing first means that on return codes 0 (for an empty key), 1 and 2 every property
        ' reads as empty.
        _giorno = ""
        _mese = ""
        _anno = ""
        _gg_validita = ""
        _num_OEE = "" 'Numero di rilevatori OEE attivi
        _num_stati = "" 'Numero stati da supervisionare
        _mac_addr = ""
        _parametroINT = ""
        _parametroSTR = ""
        StrLicenza = ""
        ' An empty key returns success with every field empty. Callers must therefore test for an
        ' empty key themselves, as CheckLicenseAlwaysWrite does.
        If key = "" Then
            'Nessuna licenza installata
            Return 0
        End If

        'controllo lunghezza
        If key.Length <> LUNGHEZZA_CHIAVE_LICENZA Then
            'chiave non valida - errore lunghezza
            Return 1
        End If

        ' The length is checked before decrypting, so the Substring calls below always have 27
        ' characters to work with.
        StrLicenza = Decrypt(key)
        CheckSumStr = MakeCheckSum(StrLicenza.Substring(0, 25))
        ' The checksum is two digits derived from the first 25 plain characters. Any edit to a
        ' value character changes the digit sum, unless the edits cancel out modulo 100.
        If CheckSumStr <> StrLicenza.Substring(25, 2) Then
            'chiave non valida - errore codice letto
            Return 2
        End If

        'SE SONO QUI LA CHIAVE E' CORRETTA
        ' separo le varie parti della licenza e ricostruisco i vari valori

        'giorno
        _giorno = StrLicenza.Substring(0, 1) & StrLicenza.Substring(9, 1)
        'mese
        _mese = StrLicenza.Substring(1, 1) & StrLicenza.Substring(10, 1)
        'anno
        _anno = "20" & StrLicenza.Substring(2, 1) & StrLicenza.Substring(11, 1)
        'gg_validita
        _gg_validita = StrLicenza.Substring(3, 1) & StrLicenza.Substring(12, 1) & StrLicenza.Substring(18, 1)
        'num_OEE Attivi
        _num_OEE = StrLicenza.Substring(4, 1) & StrLicenza.Substring(13, 1)
        'num_stati
        _num_stati = StrLicenza.Substring(5, 1) & StrLicenza.Substring(14, 1) & StrLicenza.Substring(19, 1)
        'macaddr
        _mac_addr = StrLicenza.Substring(6, 1) & StrLicenza.Substring(15, 1) & StrLicenza.Substring(20, 1) & StrLicenza.Substring(23, 1)
        'param int
        _parametroINT = StrLicenza.Substring(7, 1) & StrLicenza.Substring(16, 1) & StrLicenza.Substring(21, 1)
        'param stringa
        _parametroSTR = StrLicenza.Substring(8, 1) & StrLicenza.Substring(17, 1) & StrLicenza.Substring(22, 1) & StrLicenza.Substring(24, 1)

        'verifica MAC ADDRESS
        If Not IsMACPresent(_mac_addr) Then
            ' Code 3 is returned after the values have been filled in, so the caller can still
            ' read the decoded licence data.
            Return 3
        End If

        'SCHEDA OK
        Return 0
    End Function


    ''' <summary>
    ''' Same protocol and return codes as ParseOEELicense, applied to the 24-plus-2 NRG layout.
    ''' Meter -1 comes back as "-001".
    ''' </summary>
    Public Function ParseNRGLicense(ByVal key As String) As Integer
        Dim CheckSumStr As String
        Dim StrLicenza As String

        _giorno = ""
        _mese = ""
        _anno = ""
        _gg_validita = ""
        _num_Meter = "" 'Numero di meter attivi
        _mac_addr = ""
        _parametroINT = ""
        _parametroSTR = ""
        StrLicenza = ""
        If key = "" Then
            'Nessuna licenza installata
            Return 0
        End If

        'controllo lunghezza
        If key.Length <> LUNGHEZZA_CHIAVE_LICENZA_NRG Then
            'chiave non valida - errore lunghezza
            Return 1
        End If

        StrLicenza = Decrypt(key)
        ' The checksum covers plain indices 0-23. Indices 24-25 hold the stored digits.
        CheckSumStr = MakeCheckSum(StrLicenza.Substring(0, 24))
        If CheckSumStr <> StrLicenza.Substring(24, 2) Then
            'chiave non valida - errore codice letto
            Return 2
        End If

        'SE SONO QUI LA CHIAVE E' CORRETTA
        ' separo le varie parti della licenza e ricostruisco i vari valori

        'giorno
        _giorno = StrLicenza.Substring(0, 1) & StrLicenza.Substring(8, 1)
        'mese
        _mese = StrLicenza.Substring(1, 1) & StrLicenza.Substring(9, 1)
        'anno
        _anno = "20" & StrLicenza.Substring(2, 1) & StrLicenza.Substring(10, 1)
        'gg_validita
        _gg_validita = StrLicenza.Substring(3, 1) & StrLicenza.Substring(11, 1) & StrLicenza.Substring(16, 1)
        'num_Meter Attivi
        _num_Meter = StrLicenza.Substring(4, 1) & StrLicenza.Substring(12, 1) & StrLicenza.Substring(17, 1) & StrLicenza.Substring(21, 1)
        'macaddr
        _mac_addr = StrLicenza.Substring(5, 1) & StrLicenza.Substring(13, 1) & StrLicenza.Substring(18, 1) & StrLicenza.Substring(22, 1)
        'param int
        _parametroINT = StrLicenza.Substring(6, 1) & StrLicenza.Substring(14, 1) & StrLicenza.Substring(19, 1)
        'param stringa
        _parametroSTR = StrLicenza.Substring(7, 1) & StrLicenza.Substring(15, 1) & StrLicenza.Substring(20, 1) & StrLicenza.Substring(23, 1)

        'verifica MAC ADDRESS
        If Not IsMACPresent(_mac_addr) Then
            ' Code 3 is returned with the decoded fields already set.
            Return 3
        End If
        'SCHEDA OK
        Return 0
    End Function


    '-----------------------------------------------
    '----- FUNZIONI ACCESSORIE -------------
    '-----------------------------------------------


    Private Function MoviconLicensePresent() As Boolean
        ' Wraps the native check so that CheckLicenseAlwaysWrite can stop at crNoMovicon before
        ' touching the database.
        Return CheckValidLicense()
    End Function

    ''' <summary>
    ''' Builds the key written to column R. It is the OEE layout with two five-digit timestamp
    ''' groups inserted, so two keys built from the same values differ each minute. Unlike
    ''' GetLicenseKEY, -1 values are padded here without the "-01" substitution.
    ''' </summary>
    Private Function GetRuntimeLicense() As String
        Dim CheckSumStr As String
        Dim StrLicenza As String = ""
        Dim curDateTime As String

        'verifica parametri
        If Not IsNumeric(_gg_validita) Then Return "Errore giorni validità licenza"
        If _gg_validita < 1 And _gg_validita <> -1 Then Return "Errore giorni validità licenza"
        If Not IsNumeric(_num_OEE) Then Return "Errore numero massimo OEE"
        If _num_OEE < 1 And _num_OEE <> -1 Then Return "Errore numero massimo OEE"
        If Not IsNumeric(_num_stati) Then Return "Errore numero massimo stati"
        If _num_stati < 1 And _num_stati <> -1 Then Return "Errore numero massimo stati"
        If _mac_addr = "" Then Return "Inserire la chiave hardware"
        If _parametroINT <> "" Then If Not IsNumeric(_parametroINT) Then Return "Errore parametro numerico"

        ' ok le variabili sono numeriche
        ' quindi le estendo a numeri di due cifre
        _giorno = _giorno.PadLeft(2).Replace(" ", "0")
        _mese = _mese.PadLeft(2).Replace(" ", "0")
        _anno = _anno.PadLeft(2).Replace(" ", "0")
        _gg_validita = _gg_validita.PadLeft(3).Replace(" ", "0")
        _num_OEE = _num_OEE.PadLeft(2).Replace(" ", "0")
        _num_stati = _num_stati.PadLeft(3).Replace(" ", "0")
        _parametroINT = _parametroINT.PadLeft(3).Replace(" ", "0")
        _parametroSTR = ParametroSTR.PadRight(4)

        ' The "s" format is yyyy-MM-ddTHH:mm:ss. Indices 2/3, 5/6, 8/9, 11/12 and 14/15 are the
        ' two digits of year, month, day, hour and minute.
        curDateTime = Now.ToString("s")

        StrLicenza &= _giorno.Trim.Substring(0, 1)
        StrLicenza &= _mese.Trim.Substring(0, 1)
        StrLicenza &= _anno.Trim.Substring(2, 1)

        StrLicenza &= _gg_validita.Trim.Substring(0, 1)
        StrLicenza &= _num_OEE.Trim.Substring(0, 1)
        StrLicenza &= _num_stati.Trim.Substring(0, 1)
        StrLicenza &= _mac_addr.Substring(0, 1)
        StrLicenza &= _parametroINT.Trim.Substring(0, 1)
        StrLicenza &= _parametroSTR.Substring(0, 1)

        ' First digits of yy, MM, dd, HH and mm, placed after the first nine licence characters.
        StrLicenza &= curDateTime.Substring(2, 1)
        StrLicenza &= curDateTime.Substring(5, 1)
        StrLicenza &= curDateTime.Substring(8, 1)
        StrLicenza &= curDateTime.Substring(11, 1)
        StrLicenza &= curDateTime.Substring(14, 1)

        StrLicenza &= _giorno.Trim.Substring(1, 1)
        StrLicenza &= _mese.Trim.Substring(1, 1)
        StrLicenza &= _anno.Trim.Substring(3, 1)

        StrLicenza &= _gg_validita.Trim.Substring(1, 1)
        StrLicenza &= _num_OEE.Trim.Substring(1, 1)
        StrLicenza &= _num_stati.Trim.Substring(1, 1)
        StrLicenza &= _mac_addr.Substring(1, 1)
        StrLicenza &= _parametroINT.Trim.Substring(1, 1)
        StrLicenza &= _parametroSTR.Substring(1, 1)

        ' Second digits of the same five parts, placed after the second nine licence characters.
        StrLicenza &= curDateTime.Substring(3, 1)
        StrLicenza &= curDateTime.Substring(6, 1)
        StrLicenza &= curDateTime.Substring(9, 1)
        StrLicenza &= curDateTime.Substring(12, 1)
        StrLicenza &= curDateTime.Substring(15, 1)

        StrLicenza &= _gg_validita.Trim.Substring(2, 1)
        StrLicenza &= _num_stati.Trim.Substring(2, 1)
        StrLicenza &= _mac_addr.Substring(2, 1)
        StrLicenza &= _parametroINT.Trim.Substring(2, 1)
        StrLicenza &= _parametroSTR.Substring(2, 1)

        StrLicenza &= _mac_addr.Substring(3, 1)
        StrLicenza &= _parametroSTR.Substring(3, 1)

        ' 9 + 5 + 9 + 5 + 5 + 2 characters plus 2 checksum digits gives
        ' LUNGHEZZA_CHIAVE_LICENZA_DB (37). The checksum also covers the timestamp digits.
        CheckSumStr = MakeCheckSum(StrLicenza)
        StrLicenza &= CheckSumStr.Substring(0, 1)
        StrLicenza &= CheckSumStr.Substring(1, 1)

        GetRuntimeLicense = Crypt(StrLicenza)
    End Function

    ''' <summary>
    ''' NRG counterpart of GetRuntimeLicense. The 8-character groups plus the two timestamp groups
    ''' plus the checksum give LUNGHEZZA_CHIAVE_LICENZA_DB_NRG (36).
    ''' </summary>
    Private Function GetNRGRuntimeLicense() As String
        Dim CheckSumStr As String
        Dim StrLicenza As String = ""
        Dim curDateTime As String
        'verifica parametri
        If Not IsNumeric(_gg_validita) Then Return "Errore giorni validità licenza"
        If _gg_validita < 1 And _gg_validita <> -1 Then Return "Errore giorni validità licenza"

        If Not IsNumeric(_num_Meter) Then Return "Errore numero massimo meter"
        If _num_Meter < 1 And _num_Meter <> -1 Then Return "Errore numero massimo meter"

        If _mac_addr = "" Then Return "Inserire la chiave hardware"
        If _parametroINT <> "" Then If Not IsNumeric(_parametroINT) Then Return "Errore parametro numerico"

        ' ok le variabili sono numeriche
        ' quindi le estendo a numeri di due cifre
        _giorno = _giorno.PadLeft(2).Replace(" ", "0")
        _mese = _mese.PadLeft(2).Replace(" ", "0")
        _anno = _anno.PadLeft(2).Replace(" ", "0")
        _gg_validita = _gg_validita.PadLeft(3).Replace(" ", "0")
        _num_Meter = _num_Meter.PadLeft(4).Replace(" ", "0")

        _parametroINT = _parametroINT.PadLeft(3).Replace(" ", "0")
        _parametroSTR = ParametroSTR.PadRight(4)

        ' Same timestamp indices as the OEE runtime key.
        curDateTime = Now.ToString("s")

        StrLicenza &= _giorno.Trim.Substring(0, 1)
        StrLicenza &= _mese.Trim.Substring(0, 1)
        StrLicenza &= _anno.Trim.Substring(2, 1)

        StrLicenza &= _gg_validita.Trim.Substring(0, 1)
        StrLicenza &= _num_Meter.Trim.Substring(0, 1)
        StrLicenza &= _mac_addr.Substring(0, 1)
        StrLicenza &= _parametroINT.Trim.Substring(0, 1)
        StrLicenza &= _parametroSTR.Substring(0, 1)

        StrLicenza &= curDateTime.Substring(2, 1)
        StrLicenza &= curDateTime.Substring(5, 1)
        StrLicenza &= curDateTime.Substring(8, 1)
        StrLicenza &= curDateTime.Substring(11, 1)
        StrLicenza &= curDateTime.Substring(14, 1)

        StrLicenza &= _giorno.Trim.Substring(1, 1)
        StrLicenza &= _mese.Trim.Substring(1, 1)
        StrLicenza &= _anno.Trim.Substring(3, 1)

        StrLicenza &= _gg_validita.Trim.Substring(1, 1)
        StrLicenza &= _num_Meter.Trim.Substring(1, 1)
        StrLicenza &= _mac_addr.Substring(1, 1)
        StrLicenza &= _parametroINT.Trim.Substring(1, 1)
        StrLicenza &= _parametroSTR.Substring(1, 1)

        StrLicenza &= curDateTime.Substring(3, 1)
        StrLicenza &= curDateTime.Substring(6, 1)
        StrLicenza &= curDateTime.Substring(9, 1)
        StrLicenza &= curDateTime.Substring(12, 1)
        StrLicenza &= curDateTime.Substring(15, 1)

        StrLicenza &= _gg_validita.Trim.Substring(2, 1)
        StrLicenza &= _num_Meter.Trim.Substring(2, 1)
        StrLicenza &= _mac_addr.Substring(2, 1)
        StrLicenza &= _parametroINT.Trim.Substring(2, 1)
        StrLicenza &= _parametroSTR.Substring(2, 1)

        StrLicenza &= _num_Meter.Trim.Substring(3, 1)
        StrLicenza &= _mac_addr.Substring(3, 1)
        StrLicenza &= _parametroSTR.Substring(3, 1)

        ' The total is 8 + 5 + 8 + 5 + 5 + 3 characters plus 2 checksum digits, which is 36.
        CheckSumStr = MakeCheckSum(StrLicenza)
        StrLicenza &= CheckSumStr.Substring(0, 1)
        StrLicenza &= CheckSumStr.Substring(1, 1)

        GetNRGRuntimeLicense = Crypt(StrLicenza)
    End Function

    ''' <summary>
    ''' Called from the ChiaveHW setter. It recomputes ChiaveHWValida and MacAddr from the key that
    ''' was just stored.
    ''' </summary>
    Private Sub CheckChiaveHW()
        'verifica la chiave hardware inserita dall'utente
        Dim CheckSumStr As String
        Dim StrLicenza As String
        StrLicenza = ""
        'se la chiave hardware non è stata inserita non fa nulla
        _chiaveHWValida = True
        If _chiave_hw = "" Then Exit Sub

        'controllo lunghezza
        If _chiave_hw.Length <> LUNGHEZZA_CHIAVE_HW Then
            ' A key of the wrong length exits here without touching _mac_addr.
            _chiaveHWValida = False
            Exit Sub
        End If

        ' Decrypts the 10 characters. Plain indices 0-7 are the payload and indices 8-9 the
        ' checksum, mirroring GetHardwareKEY.
        StrLicenza = Decrypt(_chiave_hw)
        CheckSumStr = MakeCheckSum(StrLicenza.Substring(0, 8))
        If CheckSumStr <> StrLicenza.Substring(8, 2) Then
            'chiave non valida - errore chiave codice letto
            _chiaveHWValida = False
        End If

        If _chiaveHWValida Then
            ' Reads the odd positions, where GetHardwareKEY placed the four MAC digits.
            _mac_addr = StrLicenza.Substring(1, 1) & StrLicenza.Substring(3, 1) & StrLicenza.Substring(5, 1) & StrLicenza.Substring(7, 1)
        Else
            ' A bad checksum clears the MAC, so GetLicenseKEY then refuses with its hardware-key
            ' message.
            _mac_addr = ""
        End If

    End Sub

    ''' <summary>
    ''' Shifts each character code by a position-dependent amount: the 1-based position K adds (K
    ''' Mod 3) + 1, which cycles +2, +3, +1. For example, "AAA" becomes "CDB". The output has the
    ''' same length as the input.
    ''' </summary>
    Private Function Crypt(ByVal Serial As String) As String
        'Crypta la Seriale 
        'Spostando il codice ascii dei vari caratteri

        Dim K As Int32
        Dim CrSerial As String

        CrSerial = ""

        For K = 1 To Len(Serial)
            ' Mid and Chr work on 1-based positions, and Decrypt uses the same K numbering, which
            ' keeps the two methods inverse.
            CrSerial = CrSerial & Chr(Asc(Mid(Serial, K, 1)) + (K Mod 3) + 1)
        Next K

        Crypt = CrSerial

    End Function

    Private Function Decrypt(ByVal CrSerial As String) As String
        'Decrypta la stringa (Seriale) Cryptata con la funzione crypt

        Dim K As Int32
        Dim Serial As String

        Serial = ""

        For K = 1 To Len(CrSerial)
            ' Subtracts the same shift Crypt added at that position, so "CDB" becomes "AAA" again.
            Serial = Serial & Chr(Asc(Mid(CrSerial, K, 1)) - ((K Mod 3) + 1))
        Next K

        Decrypt = Serial

    End Function

    ''' <summary>
    ''' Produces a two-character checksum from the sum of all character codes modulo 100. It is used
    ''' by the key builders, the parsers and CheckChiaveHW alike.
    ''' </summary>
    Private Function MakeCheckSum(ByVal Serial As String) As String

        Dim I As Int64
        Dim CheckSum As Int64
        Dim CheckSumStr As String
        Dim wCheckSumStr As String
        CheckSum = 0

        For I = 1 To Len(Serial)
            CheckSum = CheckSum + Asc(Mid(Serial, I, 1))
        Next I

        ' For example, "AB" gives 65 + 66 = 131, and 131 Mod 100 is 31, so the result is "31".
        wCheckSumStr = Trim(CheckSum Mod 100)
        ' A one-digit remainder is padded on the right, not the left: a sum of 205 gives "50", not
        ' "05". Builders and checkers share this method, so they agree.
        CheckSumStr = wCheckSumStr.PadRight(2).Replace(" ", "0")

        MakeCheckSum = CheckSumStr
    End Function

    ''' <summary>
    ''' Takes the first interface whose status is Up, in the order the system lists them. The result
    ''' is that adapter's address as 12 hex digits with no separators.
    ''' </summary>
    Private Function GetMacAddress() As String
        Dim nics As Net.NetworkInformation.NetworkInterface() = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        Dim nic As Net.NetworkInformation.NetworkInterface = nics.FirstOrDefault(Function(x) x.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up) 'up
        Dim PhisicalAddr As Net.NetworkInformation.PhysicalAddress = nic.GetPhysicalAddress()
        Return PhisicalAddr.ToString
    End Function

    ''' <summary>
    ''' Refills the caller's list with the addresses of every interface whose status is Up, Down,
    ''' Dormant or LowerLayerDown. This lets a licence match an adapter that is currently unplugged.
    ''' </summary>
    Private Sub GetMacAddresses(ByRef MACs As List(Of String))
        Dim nics As Net.NetworkInformation.NetworkInterface() = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        Dim za As Net.NetworkInformation.NetworkInterface()
        za = nics.ToArray()
        MACs.Clear()
        For I = za.GetLowerBound(0) To za.GetUpperBound(0)
            If za(I).OperationalStatus = Net.NetworkInformation.OperationalStatus.Up Or
                za(I).OperationalStatus = Net.NetworkInformation.OperationalStatus.Down Or
                za(I).OperationalStatus = Net.NetworkInformation.OperationalStatus.Dormant Or
                za(I).OperationalStatus = Net.NetworkInformation.OperationalStatus.LowerLayerDown Then
                MACs.Add(za(I).GetPhysicalAddress.ToString)
            End If
        Next
    End Sub

    ''' <summary>
    ''' True when any collected address of exactly 12 hex digits ends with LicMAC. The comparison is
    ''' exact and case-sensitive against the uppercase digits that PhysicalAddress produces.
    ''' </summary>
    Function IsMACPresent(ByVal LicMAC As String) As Boolean
        Dim Macs As New List(Of String)
        GetMacAddresses(Macs)
        For Each m As String In Macs
            ' The length test skips addresses that are not 6 bytes, including empty ones, before
            ' Substring(8, 4) runs.
            If m.Length = 12 Then
                If LicMAC = m.Substring(8, 4) Then
                    Return True
                End If
            End If
        Next m

        Return False
    End Function


    ''' <summary>
    ''' The count is delegated to commonFunc.CountDistinct with the resource table, its ID column
    ''' and the Attiva column.
    ''' </summary>
    Private Function GetNumOEEAttivi() As Integer
        'restituisce il numero di OEE attivi 
        GetNumOEEAttivi = commonFunc.CountDistinct("tPrRisorsa", "ID", "Attiva") 'restituisce il numero del contatore istantaneo
    End Function

    ''' <summary>
    ''' Counts instruments in the DID schema through the same helper, using the Attivo column.
    ''' </summary>
    Private Function GetNumMeterAttivi() As Integer
        GetNumMeterAttivi = commonFunc.CountDistinct("DID.tEmInstruments", "ID", "Attivo")
    End Function

    ''' <summary>
    ''' Returns the largest number of configured status entries held by any single active resource.
    ''' For example, active resources with 5 and 12 entries give 12.
    ''' </summary>
    Private Function GetNumStatiAttivi() As Integer
        Dim cmd As OdbcCommand
        Try
            commonFunc.OpenConn(_ConnectionString)
            cmd = commonFunc.odbcConn.CreateCommand
            cmd.CommandType = CommandType.Text

            ' The inner query counts trk2.tStatusLogCfg rows for each active resource, and the
            ' outer query takes the maximum. isnull turns "no active resources" into 0 rather than
            ' NULL.
            cmd.CommandText = "select  isnull(Max(NumStates),0) from (SELECT count (ID_Resource_Alarm) as NumStates" &
                                      "        FROM [trk2].[tStatusLogCfg] LC inner join dbo.tprRisorsa RI on LC.ID_Resource=RI.ID" &
                                      "        where Attiva = 1" &
                                      "       group by id_resource) TAB"

            Dim rs2 As OdbcDataReader = cmd.ExecuteReader()
            If rs2.HasRows Then
                Call rs2.Read()
                GetNumStatiAttivi = rs2.GetInt32(0)
            Else
                GetNumStatiAttivi = ""
            End If
        Catch ex As Exception
            GetNumStatiAttivi = ""
        End Try

    End Function

    ' FUNZIONI DI SCRITTURA E LETTURA DELLE CHIAVI LICENZA NELL'APPOSITO DATABASE
    Public Function ScriviLicenzaStatica(ByVal KEY As String, ByVal SchemaName As String, ByRef mess As String) As Boolean
        ' Writes the static key to column S of the schema's tRunTime table and returns True only
        ' when exactly one row was affected. On an exception, mess receives the exception's
        ' message.
        Dim cmd As OdbcCommand
        Dim Res As Integer

        mess = ""

        Try
            commonFunc.OpenConn(_ConnectionString)
            cmd = commonFunc.odbcConn.CreateCommand
            cmd.CommandType = CommandType.Text
            ' The update has no WHERE clause, so it rewrites S on every row of the table.
            cmd.CommandText = "UPDATE " & SchemaName & ".tRunTime set S = ?"
            cmd.Parameters.Add("@param1", OdbcType.VarChar).Value = KEY
            Res = cmd.ExecuteNonQuery()
            ' When the table is empty, the same command is reused as an INSERT. The parameter that
            ' is still attached supplies the value for the single "?".
            If Res = 0 Then
                cmd.CommandText = "INSERT INTO " & SchemaName & ".tRunTime (S) values(?)"
                Res = cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            mess = ex.Message
            Res = 0
        End Try

        ' If the table already held several rows, the update affects more than one row and the
        ' result is False, even though the key was written.
        ScriviLicenzaStatica = (Res = 1)
    End Function

    ''' <summary>
    ''' Returns S from the first row the reader yields, or "" when there are no rows or any error
    ''' occurs. CheckLicenseAlwaysWrite treats "" as crNotPresent.
    ''' </summary>
    Private Function LeggiLicenzaStatica(ByVal SchemaName As String) As String

        Dim cmd As OdbcCommand
        Try
            commonFunc.OpenConn(_ConnectionString)
            cmd = commonFunc.odbcConn.CreateCommand
            cmd.CommandType = CommandType.Text
            cmd.CommandText = "SELECT S FROM " & SchemaName & ".tRunTime "
            Dim rs2 As OdbcDataReader = cmd.ExecuteReader()
            If rs2.HasRows Then
                Call rs2.Read()
                LeggiLicenzaStatica = rs2.GetString(0)
            Else
                LeggiLicenzaStatica = ""
            End If
        Catch ex As Exception
            LeggiLicenzaStatica = ""
        End Try
    End Function


    ''' <summary>
    ''' Same update-then-insert pattern as ScriviLicenzaStatica, but for column R. No message is
    ''' returned.
    ''' </summary>
    Private Function ScriviLicenzaRunTime(ByVal KEY As String, ByVal SchemaName As String) As Boolean
        Dim cmd As OdbcCommand
        Dim Res As Integer
        Try
            commonFunc.OpenConn(_ConnectionString)
            cmd = commonFunc.odbcConn.CreateCommand
            cmd.CommandType = CommandType.Text
            ' Every row's R column is replaced. Column S is left untouched.
            cmd.CommandText = "UPDATE " & SchemaName & ".tRunTime set R = ?"
            cmd.Parameters.Add("@param1", OdbcType.VarChar).Value = KEY
            Res = cmd.ExecuteNonQuery()
            If Res = 0 Then
                ' On an empty table, a row is created with an empty S and the runtime key in R.
                cmd.CommandText = "INSERT INTO " & SchemaName & ".tRunTime (S,R) VALUES ('', ?)"
                Res = cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Res = 0
        End Try

        ' True only when exactly one row was updated or inserted.
        ScriviLicenzaRunTime = (Res = 1)

    End Function

#Region "Estensione Licensing"

    ''' <summary>
    ''' Stores the connection string for later calls and opens the shared commonFunc connection
    ''' right away.
    ''' </summary>
    Public Sub OpenConnection(connstr)
        'METODO PER CONNESSIONE DIRETTA A DATABASE (ESTERNO a TrakMe)
        _ConnectionString = connstr
        commonFunc.OpenConn(connstr)
    End Sub

    Public Sub CloseConnection()
        'METODO PER CONNESSIONE DIRETTA A DATABASE (ESTERNO a TrakMe)
        commonFunc.CloseConn()
    End Sub

    ''' <summary>
    ''' Captions and language are handled entirely by commonFunc. This class only forwards the
    ''' calls.
    ''' </summary>
    Public Function SetCaptionsForm(ByVal currUC As System.Windows.Forms.Form) As String

        SetCaptionsForm = commonFunc.SetCaptions(currUC)

    End Function

    Public Function GetSingleCaption(ByVal objname As String) As String

        Return commonFunc.GetCaption(objname)

    End Function

    Public Sub ImpostaLinguadaDB(ByVal SchemaName As String)
        ' The language is read from the database only while no language is set (ID 0), so a value
        ' set earlier through LanguageID takes precedence.
        If commonFunc.ID_Language = 0 Then
            commonFunc.LeggiIDLingua(SchemaName)
        End If
    End Sub


    ''' <summary>
    ''' Reads and writes commonFunc's shared language ID directly, so the value is shared with every
    ''' other user of commonFunc.
    ''' </summary>
    Public Property LanguageID() As Integer
        Get
            LanguageID = commonFunc.ID_Language
        End Get
        Set(ByVal value As Integer)
            commonFunc.ID_Language = value
        End Set
    End Property

#End Region

End Class
