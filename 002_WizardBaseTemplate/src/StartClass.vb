' Drives a setup wizard that edits the files of the target project in place: its real-time
' variable database and members file, its data logger file, its project settings file, its screen
' files and a copied reports folder. Main loads the optional translation file, takes the project
' name from the arguments and starts a WizardController with the step controls, and those steps
' then call the shared creation methods here. The methods share state through the Shared fields.
' projectSettings locates every file, macchList and IOTable describe the machines and their tag
' mapping, and maccListProperties and CommonSubstitutionlist carry marker replacements from
' Crea_DataLogger and EditReportSolution into CreaSinottico. Each writer loads an XML file, looks
' elements up by name before creating them, saves the file, and reports failures in a message box
' instead of throwing.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions

Public Class StartClass

    ''' <summary>
    ''' Set by Main from the command line. With several arguments each one overwrites the previous,
    ''' so only the last is kept; with none it holds the literal "glob_ProjectName".
    ''' </summary>
    Public Shared projectName As String = ""
    ''' <summary>
    ''' Must be assigned before any file method runs. Every path below is built from
    ''' ProjectFileInfoObj and ProjectName, and the ODBC settings, connection string, DSN and report
    ''' settings are read from it as well.
    ''' </summary>
    Public Shared projectSettings As PrjSettings
    ''' <summary>
    ''' Variable names for selection lists, filled by CompilaListaVariabili. It is replaced by a
    ''' fresh list on success, but only appended to when the database file is missing.
    ''' </summary>
    Public Shared tagList As New List(Of String)
    ''' <summary>
    ''' Machines to generate objects for. The code pairs macchList(i) with IOTable(i) by index, so
    ''' both lists must keep the same length and the same order.
    ''' </summary>
    Public Shared macchList As New List(Of MaccSettings)
    ''' <summary>
    ''' One DataTable per machine. The code reads its "NomeCampo" column as the datalogger column
    ''' name and its "TagMovicon" column as the tag bound to that column; CompilaIOesistenti writes
    ''' TagMovicon back from an existing datalogger file.
    ''' </summary>
    Public Shared IOTable As New List(Of DataTable)
    ''' <summary>
    ''' Stays Nothing until Crea_DataLogger fills it with one entry per machine. CreaSinottico
    ''' iterates it, so screens can only be generated after the datalogger step. Entries are
    ''' appended on every Crea_DataLogger call.
    ''' </summary>
    Public Shared maccListProperties As List(Of MaccPropertie)
    Public Shared CommonSubstitutionlist As List(Of SubstitutionItem)

    ''' <summary>
    ''' Together with the two constants below, this is the recording interval written into each new
    ''' datalogger by CreateDatalogger: 0 hours, 0 minutes and 10 seconds, so a row is recorded
    ''' every 10 seconds. Dataloggers that already exist keep their own interval.
    ''' </summary>
    Public Const RecordTimeSec = 10
    Public Const RecordTimeMin = 0
    Public Const RecordTimeHour = 0
    ''' <summary>
    ''' Written as the TableName of every datalogger DSN, both when a datalogger is created and when
    ''' an existing one is updated, so all machines log into the same table.
    ''' </summary>
    Public Const DataLoggerTable As String = "dbo.tTrkRaw2"

    Public Const varmrk = "@"

    ''' <summary>
    ''' File di raccolta messaggi per internazionalizzazione.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared xMsg As XmlDocument = New XmlDocument()
    ''' <summary>
    ''' True only after OeeMessages.xml was found and loaded. While it is False, GetXmlMessage skips
    ''' the lookup and returns its key unchanged.
    ''' </summary>
    Public Shared xMsgOk As Boolean
    ''' <summary>
    ''' These three captions are resolved in Main after the message file has been loaded, so each
    ''' holds either the translation or the key text itself.
    ''' </summary>
    Public Shared c_selezProgetto As String = ""
    Public Shared c_progettoCriptato As String = ""
    Public Shared c_progettoInesistente As String = ""

    ''' <summary>
    ''' Entry point. STAThread gives the UI thread the single-threaded apartment that Windows Forms
    ''' dialogs need. The message file is loaded before anything calls GetXmlMessage, because the
    ''' captions resolved right after it depend on xMsgOk. The return value is 0 whatever the wizard
    ''' does.
    ''' </summary>
    <STAThread()>
    Public Shared Function Main(ByVal cmdArgs() As String) As Int32
        Dim fOeeMessages As FileInfo


        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Se disponibile, apre il file contenente tutti i messaggi 
        '' per il controllo in multi-lingua.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim fName = IO.Path.Combine(My.Application.Info.DirectoryPath, "OeeMessages.xml")
        fOeeMessages = New FileInfo(fName)
        ' The message file is optional and is looked up next to the executable. When it is absent,
        ' the program still runs with the key texts as captions. A file that exists but is not
        ' well-formed XML makes Load throw here, outside any Try.
        If fOeeMessages.Exists Then
            xMsg.Load(fOeeMessages.FullName)
            xMsgOk = True
        Else
            xMsgOk = False
        End If

        c_selezProgetto = GetXmlMessage("SELEZIONA PROGETTO MOVICON")
        c_progettoCriptato = GetXmlMessage("Progetto Criptato: seleziona un'altro progetto.")
        c_progettoInesistente = GetXmlMessage("Progetto non valido: seleziona nuovamente!")


        Dim Ret = 0
        ' Each argument overwrites projectName in turn, so the arguments "a b c" leave "c" and the
        ' earlier values are discarded.
        If cmdArgs.Length > 0 Then
            Dim t As Integer
            For t = 0 To UBound(cmdArgs) Step 1
                StartClass.projectName = cmdArgs(t)
            Next
        Else
            projectName = "glob_ProjectName"
        End If

        ' The dialog is attached to the controller before any step is added, and every step
        ' receives delegates from that dialog so it can change the main caption. Steps are
        ' registered in the order listed, and only ucStep1, ucStep2 and ucStep11 also get the
        ' delegate that enables buttons.
        Dim myController As WizardController = New WizardController

        Dim myDialog As New WizardFormBase(GetXmlMessage("Wizard Configurazione OEE"))
        myController.SetDialog(myDialog)

        myController.AddUserControl(New ucStep1(myDialog.myDelegateEnableBtn, myDialog.myDelegateChangeMainCaption))
        myController.AddUserControl(New ucStep2(myDialog.myDelegateEnableBtn, myDialog.myDelegateChangeMainCaption))
        myController.AddUserControl(New ucStep4_UDM(myDialog.myDelegateChangeMainCaption))
        myController.AddUserControl(New ucStep5_MACC(myDialog.myDelegateChangeMainCaption))
        myController.AddUserControl(New ucStep6_RIC(myDialog.myDelegateChangeMainCaption))
        myController.AddUserControl(New ucStep7_REL(myDialog.myDelegateChangeMainCaption))
        myController.AddUserControl(New ucStep8_ALM(myDialog.myDelegateChangeMainCaption))
        myController.AddUserControl(New ucStep9_TURNI(myDialog.myDelegateChangeMainCaption))
        myController.AddUserControl(New ucStep10_IO(myDialog.myDelegateChangeMainCaption))
        myController.AddUserControl(New ucStep11(myDialog.myDelegateEnableBtn, myDialog.myDelegateChangeMainCaption))

        myController.StartWizard()
        Return Ret
    End Function


    ''' <summary>
    ''' Looks a text up in the message file by matching the text attribute of a resources/ID
    ''' element, and returns that element's inner text. The key doubles as the fallback, so a
    ''' missing file or a missing entry returns the input unchanged. For example, "Wizard
    ''' Configurazione OEE" comes back as is when no ID element carries that exact text.
    ''' </summary>
    Public Shared Function GetXmlMessage(ByVal msg As String) As String
        Dim xmlEle As XmlElement
        Dim xmlReturn As String
        xmlReturn = msg
        If xMsgOk Then
            ' The key is pasted inside double quotes in the XPath, so the match is exact and
            ' case-sensitive, and only the first matching element is used.
            xmlEle = xMsg.SelectSingleNode("resources/ID[@text = """ & msg & """]")
            If Not xmlEle Is Nothing Then
                xmlReturn = xmlEle.InnerText
            End If
        End If
        Return xmlReturn
    End Function

    ''' <summary>
    ''' Reads the VariableList of a real-time database document and returns its names sorted with
    ''' the default string comparer. Structure variables are expanded into one entry per member,
    ''' joined by sMemberChar, unless bExpandStruct is False. The _SysVar_ and OEE_Machine
    ''' structures and the three global OEE variables are left out. Example: variable "Line1" of
    ''' struct type "Motor" whose members are Speed and Run gives "Line1:Speed" and "Line1:Run".
    ''' </summary>
    Private Shared Function GetVariableList(ByVal xDoc As XmlDocument, Optional ByVal bExpandStruct As Boolean = True, Optional ByVal sMemberChar As String = ":") As List(Of String)
        Dim xmlNode, xmlEle, xmlVarStructure, xmlVar As XmlElement
        Dim list As New List(Of String)
        Dim sStruct As String
        Dim nType As Integer
        Dim xmlNodes As XmlNodeList
        Dim xmlMembers As XmlNodeList
        Dim xmlStructNode As XmlElement
        Dim xmlStructure As XmlElement


        xmlNode = xDoc.SelectSingleNode("RealTimeDB/VariableList")
        xmlStructure = xDoc.SelectSingleNode("RealTimeDB/StructureList")
        xmlNodes = xmlNode.SelectNodes("Variable/Name")
        For Each xmlVar In xmlNodes
            ' Type is stored as an attribute of the Name element and converted implicitly to
            ' Integer, so each Name needs a numeric Type attribute; an empty or missing one fails
            ' the conversion.
            nType = xmlVar.GetAttribute("Type")
            sStruct = xmlVar.GetAttribute("StructType")
            If nType = Enumerations.eVariableType.enum_VAR_TYPE_STRUCT Then
                ' Both structure types excluded here are the ones this class creates itself,
                ' through Create_SysVar_Structure and CreateOEE_MachineStructure.
                If (sStruct <> "_SysVar_") And (sStruct <> "OEE_Machine") Then

                    If bExpandStruct Then
                        '-- Expand
                        xmlStructNode = xmlStructure.SelectSingleNode("Structure/Name[. = '" & sStruct & "']")
                        ' When expanding, a structure variable whose type has no Structure entry
                        ' adds nothing at all, not even its own name.
                        If Not xmlStructNode Is Nothing Then
                            xmlVarStructure = xmlStructNode.ParentNode
                            xmlMembers = xmlVarStructure.SelectNodes("MemberList/Member/Name")
                            For Each xmlEle In xmlMembers

                                list.Add(xmlVar.InnerText & sMemberChar & xmlEle.InnerText)
                            Next
                        End If
                    Else
                        ' Without expansion, the structure variable appears under its own name
                        ' only.
                        list.Add(xmlVar.InnerText)
                    End If
                End If
            ElseIf (xmlVar.InnerText <> "OEE_CnnString_OEE") And (xmlVar.InnerText <> "OEE_MachineList_OEE") And (xmlVar.InnerText <> "OEE_EnableRec_OEE") Then
                '-- Variables
                list.Add(xmlVar.InnerText)
            End If
        Next

        '-- Ordina per nome la lista di variabili
        list.Sort()

        Return list
    End Function

    ''' <summary>
    ''' Fills tagList from the project's real-time database file and puts an empty string ahead of
    ''' the sorted names. When the file is missing, a translated "no variable" message is appended
    ''' to whatever tagList already holds instead of replacing it.
    ''' </summary>
    Public Shared Sub CompilaListaVariabili()
        Dim realtimedbdoc As New XmlDocument
        Dim fRealtimeDb As FileInfo

        fRealtimeDb = New FileInfo(projectSettings.ProjectRealtimedb_fullname)
        If fRealtimeDb.Exists Then
            realtimedbdoc.Load(fRealtimeDb.FullName)
            tagList = GetVariableList(realtimedbdoc)
            ' The insert happens after GetVariableList has sorted the names, so the empty entry
            ' stays first.
            tagList.Insert(0, "")
        Else
            tagList.Add(GetXmlMessage("NESSUNA VARIABILE DISPONIBILE"))
        End If
    End Sub

    ''' <summary>
    ''' Adds one signed-word variable per machine, named after the trimmed Nome plus "_ID", in group
    ''' "OEE", with the machine ID as initial value, then saves the database. On success the
    ''' returned list holds a single entry, the saved file's path, not variable names. It is empty
    ''' when the file is missing, when macchList is empty (nothing is saved then), or after any
    ''' exception.
    ''' </summary>
    Public Shared Function Crea_VariabiliMacchine_NoStruttura() As List(Of String)

        Dim i As Long
        Dim MachineDB As String
        Dim VariableList As New List(Of String)
        Dim realtimedbdoc As New XmlDocument
        Dim fRealtimeDb As FileInfo

        Try
            '-- Aggiorno lista RTDB
            MachineDB = IO.Path.Combine(projectSettings.ProjectFileInfoObj.DirectoryName, projectSettings.ProjectName & ".movrealtimedb")
            fRealtimeDb = New FileInfo(MachineDB)
            If fRealtimeDb.Exists Then
                realtimedbdoc.Load(MachineDB)
            Else
                MsgBox(GetXmlMessage("File RealTime DB del Progetto non trovato. Impossibile creare Variabili!"), vbCritical, "Wizard OEE")
                Return VariableList
            End If

            If macchList.Count > 0 Then

                ' CreateVariable updates a variable that already exists, so rerunning refreshes
                ' initial values without duplicating entries. Example: Nome " Press " with ID 7
                ' yields "Press_ID" with initial value "7".
                For i = 0 To macchList.Count - 1
                    CreateVariable(realtimedbdoc, _
                                   macchList(i).Nome.Trim & "_ID", _
                                   Enumerations.eVariableType.enum_VAR_TYPE_SIGNWORD, _
                                   "", _
                                   "OEE", macchList(i).ID.ToString)
                Next
                Try
                    realtimedbdoc.Save(MachineDB)
                    ' The path is added only after Save succeeded; a save failure clears the list,
                    ' so callers see an empty result.
                    VariableList.Add(MachineDB)
                Catch ex As Exception
                    MsgBox(GetXmlMessage("Errore durante salvataggio del RealTimeDB. Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
                    VariableList.Clear()
                End Try

            End If

        Catch ex As Exception
            MsgBox(GetXmlMessage("Errore nella creazione delle Variabili Macchina. Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
            VariableList.Clear()

        End Try

        Return VariableList
    End Function

    ''' <summary>
    ''' Generates the per-machine structure variables and three global variables, and writes both
    ''' the real-time database and its members file. Both files must exist; otherwise nothing is
    ''' changed and an empty list is returned. On success the list holds "OEE_&lt;NomeValidato&gt;"
    ''' for each machine, followed by OEE_MachineList_OEE, OEE_CnnString_OEE and OEE_EnableRec_OEE.
    ''' Any exception or save failure returns it empty, and an empty macchList changes and saves
    ''' nothing.
    ''' </summary>
    Public Shared Function Crea_VariabiliMacchine() As List(Of String)

        Dim i As Long
        Dim MachineDB As String
        Dim MemberDB As String
        Dim VariableList As New List(Of String)
        Dim DBString As String
        Dim realtimedbdoc As New XmlDocument
        Dim memberdbdoc As New XmlDocument
        Dim fRealtimeDb As FileInfo
        Dim fMemberDb As FileInfo
        Dim maccNome As String

        Try
            '-- Aggiorno lista RTDB
            MachineDB = IO.Path.Combine(projectSettings.ProjectFileInfoObj.DirectoryName, projectSettings.ProjectName & ".movrealtimedb")
            fRealtimeDb = New FileInfo(MachineDB)
            MemberDB = IO.Path.Combine(projectSettings.ProjectFileInfoObj.DirectoryName, projectSettings.ProjectName & ".movrtmembers")
            fMemberDb = New FileInfo(MemberDB)
            If fRealtimeDb.Exists Then
                realtimedbdoc.Load(MachineDB)
            Else
                MsgBox(GetXmlMessage("File RealTime DB del Progetto non trovato. Impossibile creare Variabili!"), vbCritical, "Wizard OEE")
                Return VariableList
            End If

            '-- Aggiorno lista Member
            If fMemberDb.Exists Then
                memberdbdoc.Load(MemberDB)
            Else
                MsgBox(GetXmlMessage("File Members DB del Progetto non trovato. Impossibile creare Valori iniziali per Varabili Struttura!"), vbCritical, "Wizard OEE")
                Return VariableList
            End If

            '-- DBString conterrà poi la stringa da assegnare come valore iniziale per la variabile OEE_MachineList_OEE
            DBString = ""

            ' The OEE_Machine structure is rebuilt first, so the variables created below refer to
            ' a type that exists in the same document before it is saved.
            If macchList.Count > 0 Then

                '-- Crea la struttura OEE_Machine
                CreateOEE_MachineStructure(realtimedbdoc)

                '-- Crea le strutture OEE_<NomeMacchina> per ogni Macchina e imposta alcune proprietà nei Members
                For i = 0 To macchList.Count - 1

                    '-- Costruisce il nome della OEE_Machine validato con le parole riservate
                    maccNome = macchList(i).NomeValidato

                    '-- Le variabili OEE_Machine utilizzano la struttura creata
                    CreateVariable(realtimedbdoc, "OEE_" & maccNome, Enumerations.eVariableType.enum_VAR_TYPE_STRUCT, "OEE_Machine", "OEE")
                    ' The variable name uses NomeValidato, while the MachineName initial value set
                    ' below uses the trimmed Nome, so the display name can keep spaces and
                    ' symbols. The member names ID, MachineName, ProdStatus and CommStatus must
                    ' match those created in CreateOEE_MachineStructure and referenced by
                    ' Crea_DataLogger.
                    VariableList.Add("OEE_" & maccNome)

                    '-- Setta nella Struttura il valore inizale per l'ID Macchina
                    SetMemberInitialValue(memberdbdoc, "OEE_" & maccNome, "ID", macchList(i).ID.ToString, Enumerations.eVariableType.enum_VAR_TYPE_SIGNWORD)
                    '-- Setta nella Struttura il valore inizale per il nome Macchina
                    SetMemberInitialValue(memberdbdoc, "OEE_" & maccNome, "MachineName", macchList(i).Nome.Trim, Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                    '-- Setta nella Struttura il valore inizale per il prod status a "Prod"
                    SetMemberInitialValue(memberdbdoc, "OEE_" & maccNome, "ProdStatus", "Prod", Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                    '-- Setta nella Struttura il valore inizale per il comm status a "1"
                    SetMemberInitialValue(memberdbdoc, "OEE_" & maccNome, "CommStatus", "1", Enumerations.eVariableType.enum_VAR_TYPE_SIGNWORD)

                    '-- Aggiunge l'elenco dei campi della Struttura pre-formattati
                    DBString = DBString & "OEE_" & maccNome & "|"
                Next

                '--Crea la variabile OEE_MachineList_OEE
                CreateVariable(realtimedbdoc, "OEE_MachineList_OEE", Enumerations.eVariableType.enum_VAR_TYPE_STRING, "", "OEE", DBString)
                ' DBString lists every machine variable followed by "|". For example, machines A
                ' and B give "OEE_A|OEE_B|" with a trailing separator, and that string became the
                ' initial value of OEE_MachineList_OEE on the line above.
                VariableList.Add("OEE_MachineList_OEE")

                '--Crea la variabile OEE_CnnString_OEE, per la stringa di connessione al DB di OEE
                CreateVariable(realtimedbdoc, "OEE_CnnString_OEE", Enumerations.eVariableType.enum_VAR_TYPE_STRING, "", "OEE", projectSettings.connectionString)
                ' The connection string is stored as the initial value of a project variable,
                ' copied from projectSettings at the time this runs.
                VariableList.Add("OEE_CnnString_OEE")

                '--Crea la variabile OEE_EnableRec_OEE
                CreateVariable(realtimedbdoc, "OEE_EnableRec_OEE", Enumerations.eVariableType.enum_VAR_TYPE_BIT, "", "OEE")
                ' Created without an initial value. Its name is passed to CreateDatalogger as the
                ' enable variable of every datalogger.
                VariableList.Add("OEE_EnableRec_OEE")

                Try
                    ' The real-time database is written before the members file. If the second
                    ' Save throws, the first file is already updated while the returned list is
                    ' cleared.
                    realtimedbdoc.Save(MachineDB)
                    memberdbdoc.Save(MemberDB)
                Catch ex As Exception
                    MsgBox(GetXmlMessage("Errore durante salvataggio del RealTimeDB. Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
                    VariableList.Clear()
                End Try

            End If

        Catch ex As Exception
            MsgBox(GetXmlMessage("Errore nella creazione delle Variabili Macchina. Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
            VariableList.Clear()

        End Try

        Return VariableList
    End Function

    ''' <summary>
    ''' Creates or updates one variable in a real-time database document, keyed by the exact name
    ''' text. A new variable gets a Variable element with its Name, four flag elements and default
    ''' attributes on Name; an existing one keeps those and only has InitialValue refreshed. Type,
    ''' StructType, Group, Description and DynamicSettings are then handled on every call. The
    ''' optional ones are removed when passed empty, so a rerun with fewer options clears stale
    ''' attributes. The document is not saved here.
    ''' </summary>
    Private Shared Sub CreateVariable(ByVal xDoc As XmlDocument, _
                                      ByVal sVar As String, _
                                      ByVal nType As Integer, _
                                      ByVal sStructType As String, _
                                      ByVal sGroup As String, _
                                      Optional ByVal InitialValue As String = "", _
                                      Optional ByVal sDevice As String = "", _
                                      Optional ByVal sUnitID As String = "", _
                                      Optional ByVal sAddress As String = "", _
                                      Optional ByVal sDescription As String = "")


        Dim xmlNode, xmlPar, xmlEle As XmlElement
        Dim xmlText As XmlText
        xmlNode = xDoc.SelectSingleNode("RealTimeDB/VariableList")

        ' All attributes live on the Name element, not on Variable; GetVariableList and the other
        ' lookups depend on that layout.
        xmlEle = xmlNode.SelectSingleNode("Variable/Name[. = """ & sVar & """]")
        If xmlEle Is Nothing Then

            '-- Non esiste crea una nuova variabile
            xmlPar = xDoc.CreateElement("Variable")
            ' The Variable element is attached first and its children are appended after, so the
            ' Name element is always its first child.
            xmlNode.AppendChild(xmlPar)
            xmlEle = xDoc.CreateElement("Name")
            xmlPar.AppendChild(xmlEle)
            xmlText = xDoc.CreateTextNode("text")
            xmlText.Value = sVar
            xmlEle.AppendChild(xmlText)
            xmlNode = xDoc.CreateElement("EnableTrace")
            xmlText = xDoc.CreateTextNode("text")
            xmlText.Value = "0"
            xmlNode.AppendChild(xmlText)
            xmlNode.SetAttribute("DurationDays", "730")
            xmlPar.AppendChild(xmlNode)
            xmlNode = xDoc.CreateElement("EnableOPCServer")
            xmlText = xDoc.CreateTextNode("text")
            xmlText.Value = "0"
            xmlNode.AppendChild(xmlText)
            xmlPar.AppendChild(xmlNode)
            xmlNode = xDoc.CreateElement("EnableNetworkClient")
            xmlText = xDoc.CreateTextNode("text")
            xmlText.Value = "0"
            xmlNode.AppendChild(xmlText)
            xmlNode.SetAttribute("EnableTCPIPServer", "1")
            xmlPar.AppendChild(xmlNode)
            xmlNode = xDoc.CreateElement("EnableMapRealTimeToDB")
            xmlText = xDoc.CreateTextNode("text")
            xmlText.Value = "0"
            xmlNode.AppendChild(xmlText)
            xmlPar.AppendChild(xmlNode)

            ' These defaults apply only on creation; an existing variable keeps whatever address,
            ' retentive or sharing settings the project already has.
            xmlEle.SetAttribute("AreaType", "1")
            xmlEle.SetAttribute("Address", "0")
            xmlEle.SetAttribute("Bit", "0")
            xmlEle.SetAttribute("Shared", "0")
            xmlEle.SetAttribute("Retentive", "0")
            xmlEle.SetAttribute("InitQuality", "192")
            xmlEle.SetAttribute("InitialValue", InitialValue)
        Else
            xmlEle.SetAttribute("InitialValue", InitialValue)
        End If
        xmlEle.SetAttribute("Type", nType)
        ' An empty sStructType removes the attribute, which is how plain variables end up without
        ' a struct type.
        If sStructType <> "" Then
            xmlEle.SetAttribute("StructType", sStructType)
        Else
            xmlEle.RemoveAttribute("StructType")
        End If
        If sGroup <> "" Then
            xmlEle.SetAttribute("Group", sGroup)
        Else
            xmlEle.RemoveAttribute("Group")
        End If
        If sDescription <> "" Then
            xmlEle.SetAttribute("Description", sDescription)
        Else
            xmlEle.RemoveAttribute("Description")
        End If
        ' The driver binding is written only when device, unit and address are all non-empty.
        ' Example: device "PLC1", unit "1" and address "100" give "[DRV]Modbus
        ' TCPIP.Sta=PLC1|Unit=1|FC=2|SA=100". Every caller in this class omits these arguments, so
        ' the attribute is removed.
        If sDevice <> "" And sAddress <> "" And sUnitID <> "" Then
            xmlEle.SetAttribute("DynamicSettings", "[DRV]Modbus TCPIP.Sta=" & sDevice & "|Unit=" & sUnitID & "|FC=2|SA=" & sAddress)
        Else
            xmlEle.RemoveAttribute("DynamicSettings")
        End If
    End Sub

    ''' <summary>
    ''' Deletes any existing OEE_Machine structure and rebuilds it with the fixed member list, so
    ''' member names and types match this code even if the project copy was edited. Each member is a
    ''' Member element holding a Name whose text is the member name and whose Type attribute is the
    ''' variable type. It returns 0 whether or not it succeeded; an exception is only shown in a
    ''' message box. The caller saves the document.
    ''' </summary>
    Private Shared Function CreateOEE_MachineStructure(ByVal xDoc As XmlDocument)

        Dim sVar As String = "OEE_Machine"

        Try
            Dim xmlNode, xmlPar, xmlStructNode, xmlStructure, xmlMemberNode, xmlMember As XmlElement
            Dim xmlText As XmlText

            xmlNode = xDoc.SelectSingleNode("RealTimeDB/StructureList")

            '-- Verifica se esiste già la variabile per cancellarla e ricrearla
            xmlStructure = xmlNode.SelectSingleNode("Structure/Name[. = """ & sVar & """]")
            ' Only the first matching structure is removed, by taking its Structure element out of
            ' the parent list.
            If Not xmlStructure Is Nothing Then
                xmlStructure.ParentNode.ParentNode.RemoveChild(xmlStructure.ParentNode)
            End If

            xmlStructure = xmlNode.SelectSingleNode("Structure/Name[. = """ & sVar & """]")
            ' After the removal above the lookup finds nothing, so this branch is what actually
            ' creates the structure.
            If xmlStructure Is Nothing Then

                '-- Crea la struttura
                xmlPar = xDoc.CreateElement("Structure")
                xmlNode.AppendChild(xmlPar)
                '-- Nome della Struttura
                xmlStructure = xDoc.CreateElement("Name")
                xmlPar.AppendChild(xmlStructure)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = sVar
                xmlStructure.AppendChild(xmlText)
                '-- Lista dei Members
                xmlStructNode = xDoc.CreateElement("MemberList")
                xmlPar.AppendChild(xmlStructNode)
                '-- Member
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)

                '-- Prima riga "ID"
                xmlMember = xDoc.CreateElement("Name")
                ' The member order below is the order the structure will have in the project.
                ' These member names are the suffixes that Crea_DataLogger builds after ":" for
                ' screen markers and datalogger columns, so renaming one means updating it there
                ' too.
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "ID"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)


                '-- Seconda "Prod"
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "ProdStatus"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Terza "Comm"
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "CommStatus"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)


                '-- Quarta "nome"
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "MachineName"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Altre variabili standard
                '-- OEE
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_FLOAT)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Value"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- PerformanceRate
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_FLOAT)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Performance"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- AvailabilityRate
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_FLOAT)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Availability"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- QualityRate
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_FLOAT)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Quality"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- DateTime 
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Date"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Shift
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Shift"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- DateTimeUpdate
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_DateUpdate"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Resource
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Resource"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- RecipeCode
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_RecipeCode"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- RecipeDescription
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_STRING)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_RecipeDescription"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Pieces Min
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Pieces_min"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Pieces Gross
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Pieces_gross"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Pieces Good
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Pieces_good"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Pieces Scrap
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Pieces_scrap"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Time Totale
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DOUBLE)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Time_tot"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Time Disponibile
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DOUBLE)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Time_avail"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Time running 
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DOUBLE)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Time_run"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Time stop prod
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DOUBLE)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Time_stop_prod"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Time stop no prod
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DOUBLE)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Time_stop_no_prod"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Pieces theoretic
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Pieces_theoretical"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Ideal Run Rate
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_IdealRunRate"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Run rate attuale
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_ActualRunRate"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Pieces gross multiplicate IN
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Pieces_gross_multIN"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Pieces good multiplicate OUT 
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Pieces_good_multOUT"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

                '-- Pieces scrap multiplicate OUT
                xmlMemberNode = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlMemberNode)
                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", Enumerations.eVariableType.enum_VAR_TYPE_DWORD)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "OEE_Pieces_scrap_multOUT"
                xmlMember.AppendChild(xmlText)
                xmlMemberNode.AppendChild(xmlMember)

            End If

        Catch ex As Exception
            MsgBox(GetXmlMessage("CreateOEE_MachineStructure -> exception: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Sets the initial value of one structure member for one variable in the members file,
    ''' creating the Variable entry and the Member entry as needed. A new Member gets Type and
    ''' InitialValue plus four flag elements; an existing Member only has InitialValue replaced and
    ''' keeps its Type. It returns 0 in every case. Failures are shown in a message box, and the
    ''' document may be left partly edited.
    ''' </summary>
    Private Shared Function SetMemberInitialValue(ByRef xDoc As XmlDocument, _
                                                  ByVal sVarname As String, _
                                                  ByVal sMemberName As String, _
                                                  ByVal sInitialValue As String, _
                                                  ByVal mType As Enumerations.eVariableType) As Integer

        Try

            Dim xmlNode, xmlEle, xmlPar, xmlVariable, xmlStructNode, xmlMember As XmlElement
            Dim xmlText As XmlText

            xmlNode = xDoc.SelectSingleNode("MembersListDB/VariableList")

            ' The variable is matched by the exact text of its Name element under
            ' MembersListDB/VariableList.
            xmlPar = xmlNode.SelectSingleNode("Variable/Name[. = """ & sVarname & """]")

            '-- Non esiste crea una nuova variabile
            If xmlPar Is Nothing Then
                xmlEle = xDoc.CreateElement("Variable")


                xmlNode.AppendChild(xmlEle)

                xmlPar = xDoc.CreateElement("Name")
                xmlEle.AppendChild(xmlPar)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = sVarname
                xmlPar.AppendChild(xmlText)

                xmlStructNode = xDoc.CreateElement("MemberList")
                xmlEle.AppendChild(xmlStructNode)
            End If

            ' The lookup is repeated so that both the new and the existing case continue from the
            ' same Name element and its MemberList.
            xmlNode = xDoc.SelectSingleNode("MembersListDB/VariableList")
            xmlPar = xmlNode.SelectSingleNode("Variable/Name[. = """ & sVarname & """]")
            xmlEle = xmlPar.ParentNode
            xmlStructNode = xmlEle.SelectSingleNode("MemberList")

            '-- Se il Member non esiste lo crea
            xmlMember = xmlStructNode.SelectSingleNode("Member/Name[. = """ & sMemberName & """]")
            ' Members are matched by name within this variable only, so a member with the same
            ' name under another variable is untouched.
            If xmlMember Is Nothing Then
                xmlVariable = xDoc.CreateElement("Member")
                xmlStructNode.AppendChild(xmlVariable)


                xmlMember = xDoc.CreateElement("Name")
                xmlMember.SetAttribute("Type", mType)
                xmlMember.SetAttribute("InitialValue", sInitialValue)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = sMemberName
                xmlMember.AppendChild(xmlText)

                xmlVariable.AppendChild(xmlMember)

                xmlMember = xDoc.CreateElement("EnableTrace")
                xmlMember.SetAttribute("DurationDays", &HFFFF)
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "0"
                xmlMember.AppendChild(xmlText)
                xmlVariable.AppendChild(xmlMember)

                xmlMember = xDoc.CreateElement("EnableOpcServer")
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "0"
                xmlMember.AppendChild(xmlText)
                xmlVariable.AppendChild(xmlMember)

                xmlMember = xDoc.CreateElement("EnableNetworkClient")
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "0"
                xmlMember.AppendChild(xmlText)
                xmlVariable.AppendChild(xmlMember)

                xmlMember = xDoc.CreateElement("EnableMapRealTimeToDB")
                xmlText = xDoc.CreateTextNode("text")
                xmlText.Value = "0"
                xmlMember.AppendChild(xmlText)
                xmlVariable.AppendChild(xmlMember)

                ' The Member element was already appended above. Appending it again moves it to
                ' the end of MemberList, where it already is, so no second copy is created.
                xmlStructNode.AppendChild(xmlVariable)
            Else
                ' Rerunning the wizard therefore refreshes values such as ID and MachineName
                ' without duplicating members.
                xmlMember.SetAttribute("InitialValue", sInitialValue)
            End If

        Catch ex As Exception
            MsgBox(GetXmlMessage("SetMemberInitialValue -> exception: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Ensures the project has a _SysVar_ variable. It returns False without saving when the
    ''' variable already exists, when the real-time database is missing, or when the structure could
    ''' not be imported, and it also returns False on save failure. True means the variable was
    ''' created and the file written. The structure is imported from SysVar.xml only when the
    ''' project lacks it, and the variable is then created with no group.
    ''' </summary>
    Public Shared Function Crea_Variabile_SysVar() As Boolean

        Dim ret As Boolean = False
        Dim realtimedbdoc As New XmlDocument
        Dim fRealtimeDb As FileInfo
        Dim fname As String
        Dim xmlEle As XmlElement

        Try
            '-- Aggiorno lista RTDB
            fname = IO.Path.Combine(projectSettings.ProjectFileInfoObj.DirectoryName, projectSettings.ProjectName & ".movrealtimedb")
            fRealtimeDb = New FileInfo(fname)
            If fRealtimeDb.Exists Then
                realtimedbdoc.Load(fname)
            Else
                MsgBox(GetXmlMessage("File RealTime DB del Progetto non trovato. Impossibile creare Variabili!"), vbCritical, "Wizard OEE")
                Return ret
            End If

            '-- Cerca la variablile _SysVar_
            xmlEle = realtimedbdoc.SelectSingleNode("/RealTimeDB/VariableList/Variable[Name=""_SysVar_""]")
            ' The existence test is on the Variable element whose Name child equals _SysVar_, so
            ' an existing variable prevents any change, including to its structure.
            If Not xmlEle Is Nothing Then
                '-- Esiste giá
                Return False
            End If

            '-- Cerca la struttura _SysVar_
            xmlEle = realtimedbdoc.SelectSingleNode("/RealTimeDB/StructureList/Structure[Name=""_SysVar_""]")

            '-- Crea la struttura _SysVar_
            If xmlEle Is Nothing Then
                If Not Create_SysVar_Structure(realtimedbdoc) Then Return False
            End If
            '-- Crea la variabile _SysVar_
            CreateVariable(realtimedbdoc, "_SysVar_", Enumerations.eVariableType.enum_VAR_TYPE_STRUCT, "_SysVar_", "")
            ret = True

            Try
                ' ret was set to True just before this and is reset to False if Save throws, so
                ' True always means the file was written.
                realtimedbdoc.Save(fname)
            Catch ex As Exception
                MsgBox(GetXmlMessage("Errore durante salvataggio del RealTimeDB. Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
                ret = False
            End Try


        Catch ex As Exception
            MsgBox(GetXmlMessage("Errore nella creazione delle Variabili Macchina. Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
            ret = False
        End Try


        Return ret

    End Function

    ''' <summary>
    ''' Copies the _SysVar_ structure from SysVar.xml next to the executable into the project
    ''' document's StructureList. It returns False when the file is missing, when its root is not a
    ''' Structure named _SysVar_, when the target has no StructureList, or on any exception, and
    ''' True once the node is appended. The caller saves the document.
    ''' </summary>
    Private Shared Function Create_SysVar_Structure(ByRef xDoc As XmlDocument) As Boolean

        Dim fsTemplate As FileInfo
        Dim ret As Boolean = False
        Dim filename As String = "SysVar.xml"
        Dim sysVarPath As String = IO.Path.Combine(My.Application.Info.DirectoryPath, filename)
        Dim xmlImportStruct, xmlStructure, xmlStructureList As XmlElement
        Dim xmlSysVarDoc As New XmlDocument

        fsTemplate = New FileInfo(sysVarPath)
        Try
            If Not fsTemplate.Exists Then
                MsgBox(GetXmlMessage("File SysVar.xml non trovato! Impossibile creare la struttura _SysVar_"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Wizard OEE")
                Return False
            End If

            '-- Carica in memoria il file _SysVar_
            xmlSysVarDoc.Load(fsTemplate.FullName)
            '-- Ricerca la struttura _SysVar_()
            xmlStructure = xmlSysVarDoc.SelectSingleNode("/Structure[Name=""_SysVar_""]")
            ' The XPath starts at the document root, so the template file must have Structure as
            ' its root element.
            If xmlStructure Is Nothing Then Return False

            ' ImportNode with deep set to True copies the whole subtree into the target document;
            ' a node that belongs to another XmlDocument cannot be appended directly.
            xmlImportStruct = xDoc.ImportNode(xmlStructure, True)
            xmlStructureList = xDoc.SelectSingleNode("/RealTimeDB/StructureList")
            If xmlStructureList Is Nothing Then Return False

            xmlStructureList.AppendChild(xmlImportStruct)
            ret = True


        Catch ex As Exception
            MsgBox(GetXmlMessage("Create_SysVar_Structure -> exception: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' First builds, per machine, the marker substitutions used later by CreaSinottico and stores
    ''' one MaccPropertie per machine in maccListProperties. Then it creates or resets one
    ''' datalogger per machine, named "OEE_&lt;NomeValidato&gt;" with enable variable
    ''' OEE_EnableRec_OEE, in the project's datalogger file, and fills its columns. It returns the
    ''' datalogger names when the file was saved. It returns an empty list when the file is missing,
    ''' on save failure, or on any exception; an empty macchList saves nothing.
    ''' </summary>
    Public Shared Function Crea_DataLogger() As List(Of String)

        Dim i As Long
        Dim RecDB As String
        Dim DataLoggerList As New List(Of String)
        Dim recipedbdoc As New XmlDocument
        Dim dataLoggerName As String
        Dim fDataloggerDb As FileInfo
        Dim dr As DataRow
        Dim maccProp As MaccPropertie
        Dim subst As SubstitutionItem
        Dim neighbourIndex As Integer
        Dim neighbourName As String

        Try

            '-- Aggiorno lista RTDB
            RecDB = IO.Path.Combine(projectSettings.ProjectFileInfoObj.DirectoryName, projectSettings.ProjectName & ".movdlrec")
            fDataloggerDb = New FileInfo(RecDB)
            If fDataloggerDb.Exists Then
                recipedbdoc.Load(RecDB)
            Else
                MsgBox(GetXmlMessage("File DataLogger del Progetto non trovato. Impossibile creare DataLogger!"), vbCritical, "Wizard OEE")
                Return DataLoggerList
            End If

            If macchList.Count > 0 Then

                'popola il dizionario delle sostituzioni
                For i = 0 To macchList.Count - 1

                    maccProp = New MaccPropertie(macchList(i).NomeValidato)

                    ' With one machine, both previous and next point back to that same machine, so
                    ' the navigation markers still resolve.
                    If macchList.Count = 1 Then
                        neighbourName = "OEE_" & macchList(0).NomeValidato
                        subst = New SubstitutionItem(varmrk & "SynopticPrev" & varmrk, neighbourName)
                        maccProp.substitutionList.Add(subst)
                        subst = New SubstitutionItem(varmrk & "SynopticNext" & varmrk, neighbourName)
                        maccProp.substitutionList.Add(subst)
                    Else
                        ' Neighbours wrap around the list. Example with machines A, B and C: for A
                        ' (i=0) previous is C (index 2) and next is B; for C (i=2) previous is B
                        ' and next wraps to A.
                        neighbourIndex = IIf(i - 1 < 0, macchList.Count - 1, i - 1)
                        neighbourName = "OEE_" & macchList(neighbourIndex).NomeValidato
                        subst = New SubstitutionItem(varmrk & "SynopticPrev" & varmrk, neighbourName)
                        maccProp.substitutionList.Add(subst)
                        neighbourIndex = IIf(i + 1 >= macchList.Count, 0, i + 1)
                        neighbourName = "OEE_" & macchList(neighbourIndex).NomeValidato
                        subst = New SubstitutionItem(varmrk & "SynopticNext" & varmrk, neighbourName)
                        maccProp.substitutionList.Add(subst)
                    End If


                    ' Each fixed marker "@Name@" maps to a member of this machine's structure
                    ' variable, written as oeeName, then ":", then the member name, matching the
                    ' members that CreateOEE_MachineStructure defines.
                    subst = New SubstitutionItem(varmrk & "IDResource" & varmrk, maccProp.oeeName & ":ID")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "MachineName" & varmrk, maccProp.oeeName & ":MachineName")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "ProdStatus" & varmrk, maccProp.oeeName & ":ProdStatus")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "CommStatus" & varmrk, maccProp.oeeName & ":CommStatus")
                    maccProp.substitutionList.Add(subst)

                    subst = New SubstitutionItem(varmrk & "OEE_Availability" & varmrk, maccProp.oeeName & ":OEE_Availability")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Performance" & varmrk, maccProp.oeeName & ":OEE_Performance")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Quality" & varmrk, maccProp.oeeName & ":OEE_Quality")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Value" & varmrk, maccProp.oeeName & ":OEE_Value")
                    maccProp.substitutionList.Add(subst)

                    subst = New SubstitutionItem(varmrk & "OEE_Date" & varmrk, maccProp.oeeName & ":OEE_Date")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Shift" & varmrk, maccProp.oeeName & ":OEE_Shift")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_DateUpdate" & varmrk, maccProp.oeeName & ":OEE_DateUpdate")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Resource" & varmrk, maccProp.oeeName & ":OEE_Resource")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_RecipeCode" & varmrk, maccProp.oeeName & ":OEE_RecipeCode")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_RecipeDescription" & varmrk, maccProp.oeeName & ":OEE_RecipeDescription")
                    maccProp.substitutionList.Add(subst)

                    subst = New SubstitutionItem(varmrk & "OEE_Pieces_min" & varmrk, maccProp.oeeName & ":OEE_Pieces_min")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Pieces_gross" & varmrk, maccProp.oeeName & ":OEE_Pieces_gross")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Pieces_good" & varmrk, maccProp.oeeName & ":OEE_Pieces_good")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Pieces_scrap" & varmrk, maccProp.oeeName & ":OEE_Pieces_scrap")
                    maccProp.substitutionList.Add(subst)

                    subst = New SubstitutionItem(varmrk & "OEE_Time_tot" & varmrk, maccProp.oeeName & ":OEE_Time_tot")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Time_avail" & varmrk, maccProp.oeeName & ":OEE_Time_avail")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Time_run" & varmrk, maccProp.oeeName & ":OEE_Time_run")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Time_stop_prod" & varmrk, maccProp.oeeName & ":OEE_Time_stop_prod")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Time_stop_no_prod" & varmrk, maccProp.oeeName & ":OEE_Time_stop_no_prod")
                    maccProp.substitutionList.Add(subst)


                    subst = New SubstitutionItem(varmrk & "OEE_Pieces_theoretical" & varmrk, maccProp.oeeName & ":OEE_Pieces_theoretical")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_IdealRunRate" & varmrk, maccProp.oeeName & ":OEE_IdealRunRate")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_ActualRunRate" & varmrk, maccProp.oeeName & ":OEE_ActualRunRate")
                    maccProp.substitutionList.Add(subst)

                    subst = New SubstitutionItem(varmrk & "OEE_Pieces_gross_multIN" & varmrk, maccProp.oeeName & ":OEE_Pieces_gross_multIN")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Pieces_good_multOUT" & varmrk, maccProp.oeeName & ":OEE_Pieces_good_multOUT")
                    maccProp.substitutionList.Add(subst)
                    subst = New SubstitutionItem(varmrk & "OEE_Pieces_scrap_multOUT" & varmrk, maccProp.oeeName & ":OEE_Pieces_scrap_multOUT")
                    maccProp.substitutionList.Add(subst)

                    '-- mappa la tabella dei tag esistenti sui campi della tabella nel dizionario sostituzioni per i sinottici
                    For Each dr In IOTable(i).Rows
                        ' User-mapped fields become extra markers, with "@<NomeCampo>@" mapped to
                        ' the chosen tag. Rows without a tag are skipped, so those markers stay
                        ' unreplaced in the screen text.
                        If dr.Item("TagMovicon").ToString.Trim <> "" Then
                            subst = New SubstitutionItem(varmrk & dr.Item("NomeCampo").ToString.Trim & varmrk, dr.Item("TagMovicon").ToString.Trim)
                            maccProp.substitutionList.Add(subst)
                        End If
                    Next
                    'aggiunge la macchina alla lista delle macchine per i sinottici
                    If maccListProperties Is Nothing Then
                        maccListProperties = New List(Of MaccPropertie)
                    End If
                    maccListProperties.Add(maccProp)
                Next
                For i = 0 To macchList.Count - 1

                    '-- Crea il Datalogger per l'analisi a stratificazione delle performances.
                    dataLoggerName = "OEE_" & macchList(i).NomeValidato
                    ' CreateDatalogger must run before CreateDataloggerColumn for the same name,
                    ' because it both creates the datalogger and empties its ColumnList. Columns
                    ' added to a datalogger that does not exist are silently dropped.
                    CreateDatalogger(recipedbdoc, dataLoggerName, "OEE_EnableRec_OEE")
                    DataLoggerList.Add(dataLoggerName)

                    '-- Crea le colonne

                    CreateDataloggerColumn(recipedbdoc, dataLoggerName, "IDResource", "OEE_" & macchList(i).NomeValidato & ":ID")

                    '-- crea i campi fissi
                    CreateDataloggerColumn(recipedbdoc, dataLoggerName, "ProdStatus", "OEE_" & macchList(i).NomeValidato & ":ProdStatus")
                    ' The IDResource, ProdStatus and commStatus columns come first in every
                    ' datalogger, followed by the user-mapped fields in IOTable row order.
                    CreateDataloggerColumn(recipedbdoc, dataLoggerName, "commStatus", "OEE_" & macchList(i).NomeValidato & ":CommStatus")

                    '-- per ogni macchina crea campi del datalogger associati ai tag indicati dall'utente 
                    '-- e memorizzati nella tabella apposita
                    For Each dr In IOTable(i).Rows
                        ' A DBNull cell is not Nothing, but its ToString is empty, so the
                        ' trimmed-text test below is what actually skips unmapped rows.
                        If Not dr.Item("TagMovicon") Is Nothing Then
                            If dr.Item("TagMovicon").ToString.Trim <> "" Then
                                CreateDataloggerColumn(recipedbdoc, dataLoggerName, dr.Item("NomeCampo").ToString.Trim, dr.Item("TagMovicon").ToString.Trim)
                            End If
                        End If
                    Next
                Next

                Try
                    If Not recipedbdoc Is Nothing Then
                        recipedbdoc.Save(RecDB)
                    End If
                Catch ex As Exception
                    MsgBox(GetXmlMessage("Errore durante salvataggio del DataLogger. Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
                    DataLoggerList.Clear()
                End Try
            End If

        Catch ex As Exception
            MsgBox(GetXmlMessage("Errore durante salvataggio del DataLogger. Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
            DataLoggerList.Clear()
        End Try

        Return DataLoggerList

    End Function

    ''' <summary>
    ''' Creates a datalogger named sDlr in the DLAndRecipe document, or updates an existing one, and
    ''' leaves it with an empty ColumnList for CreateDataloggerColumn to fill. A new one gets
    ''' time-based recording from the class constants, a DSN element with table, user and data
    ''' source name from projectSettings, and EnableTime bound to sEnableVar. An existing one only
    ''' has its table name, user, data source name and enable variable refreshed, and its other
    ''' settings stay as the project has them.
    ''' </summary>
    Private Shared Sub CreateDatalogger(ByVal xDoc As XmlDocument, _
                                      ByVal sDlr As String, ByVal sEnableVar As String)

        Dim xmlEle, xmlParent, xmlRecipe, xmlVars, xmlDSN, xmlList As XmlElement
        Dim xmlText As XmlText
        xmlParent = xDoc.SelectSingleNode("DLAndRecipe/DLRecipeList")

        ' The lookup returns the Name element, so the path for an existing datalogger reaches DSN
        ' and Variables through ".." from that element.
        xmlRecipe = xmlParent.SelectSingleNode("DLRecipe/Name[. = """ & sDlr & """]")
        If xmlRecipe Is Nothing Then

            '-- Non esiste crea un nuovo datalogger
            xmlEle = xDoc.CreateElement("DLRecipe")
            ' In this branch xmlEle is the new DLRecipe element; in the other branch it stays
            ' Nothing, which the check after the If relies on.
            xmlParent.AppendChild(xmlEle)

            xmlRecipe = xDoc.CreateElement("Name")
            xmlEle.AppendChild(xmlRecipe)
            xmlText = xDoc.CreateTextNode("text")
            xmlText.Value = sDlr
            xmlRecipe.SetAttribute("CRWFile", "")
            xmlRecipe.SetAttribute("printer", "")
            xmlRecipe.SetAttribute("Enabled", "1")
            xmlRecipe.SetAttribute("IsRecipe", "0")
            xmlRecipe.SetAttribute("AlwaysInUse", "1")
            xmlRecipe.SetAttribute("EnableTimeFromTo", "0")
            xmlRecipe.SetAttribute("RecordOnTime", "1")
            xmlRecipe.SetAttribute("RecordOnVariable", "0")
            xmlRecipe.SetAttribute("RecordOnChange", "0")
            xmlRecipe.SetAttribute("RecordOnQualityGood", "0")
            xmlRecipe.SetAttribute("EnableDeadBand", "0")
            xmlRecipe.SetAttribute("DeadBandPercent", "0")
            xmlRecipe.SetAttribute("DeadBand", "30")
            ' The three record-time parts come from RecordTimeHour, RecordTimeMin and
            ' RecordTimeSec and are converted to text when passed to SetAttribute.
            xmlRecipe.SetAttribute("TimeRecHour", RecordTimeHour)
            xmlRecipe.SetAttribute("TimeRecMin", RecordTimeMin)
            xmlRecipe.SetAttribute("TimeRecSec", RecordTimeSec)
            xmlRecipe.SetAttribute("TimeRecMsec", "0")
            xmlRecipe.SetAttribute("EnableTimeFrom", "2009-12-01T00:00:00Z")
            xmlRecipe.SetAttribute("EnableTimeTo", "2009-12-01T00:00:00Z")
            xmlRecipe.AppendChild(xmlText)
            xmlDSN = xDoc.CreateElement("DSN")
            xmlDSN.SetAttribute("TableName", DataLoggerTable)
            xmlDSN.SetAttribute("RecycleDBConnection", "1")
            xmlDSN.SetAttribute("SendAdministrativeAlert", "1")
            xmlDSN.SetAttribute("MaxError", "3")
            xmlDSN.SetAttribute("MaxNumberTrans", "10")
            xmlDSN.SetAttribute("MaxCacheBeforeFlush", "32767")
            xmlDSN.SetAttribute("User", projectSettings.odbcSelectedValues.user)
            xmlDSN.SetAttribute("VarCharsMax", "255")
            xmlDSN.SetAttribute("TimeCol", "")
            xmlDSN.SetAttribute("LocalTimeCol", "")
            xmlDSN.SetAttribute("MSecCol", "")
            xmlDSN.SetAttribute("ReasonColName", "")
            xmlDSN.SetAttribute("UserColName", "")
            xmlDSN.SetAttribute("DurationDays", "3")
            xmlDSN.SetAttribute("DurationHours", "0")
            xmlDSN.SetAttribute("DurationMinutes", "10")
            xmlDSN.SetAttribute("UseInMemoryDB", "0")
            xmlDSN.SetAttribute("IMDBSharedTable", "1")
            xmlDSN.SetAttribute("IMDBSaveColumnName", "1")
            xmlDSN.SetAttribute("IMDBExportXMLTable", "0")
            xmlDSN.SetAttribute("IMDBCryptFile", "0")
            xmlDSN.SetAttribute("SecWriteBehindDelay", "10")
            xmlDSN.SetAttribute("MaxRecordsNumber", "0")
            xmlDSN.SetAttribute("cIMDBDelimiter", "")
            xmlDSN.SetAttribute("cIMDBEndOfLine", "")
            ' The DSN text is the data source selected in projectSettings, and the user name comes
            ' from the ODBC settings, the same account that CreateUserForDatalogger registers in
            ' the project.
            xmlDSN.InnerText = projectSettings.selectedDSN
            xmlEle.AppendChild(xmlDSN)

            xmlVars = xDoc.CreateElement("Variables")
            xmlVars.SetAttribute("Record", "")
            xmlVars.SetAttribute("Print", "")
            xmlVars.SetAttribute("Reset", "")
            xmlVars.SetAttribute("EnableTime", sEnableVar)
            xmlEle.AppendChild(xmlVars)
            xmlList = xDoc.CreateElement("ColumnList")
            xmlEle.AppendChild(xmlList)

        Else
            xmlDSN = xmlParent.SelectSingleNode("DLRecipe/Name[. = """ & sDlr & """]/../DSN")
            xmlDSN.SetAttribute("TableName", DataLoggerTable)
            xmlDSN.SetAttribute("User", projectSettings.odbcSelectedValues.user)
            xmlDSN.InnerText = projectSettings.selectedDSN

            xmlVars = xmlParent.SelectSingleNode("DLRecipe/Name[. = """ & sDlr & """]/../Variables")
            xmlVars.SetAttribute("EnableTime", sEnableVar)

        End If

        ' For an existing datalogger, the DLRecipe element is reached as the parent of the Name
        ' element found earlier.
        If xmlEle Is Nothing Then
            xmlEle = xmlRecipe.ParentNode
        End If

        '-- Svuota lista 
        xmlList = xmlEle.SelectSingleNode("ColumnList")
        ' RemoveAll drops every column and any attribute of ColumnList, so each run rebuilds the
        ' column set from scratch and mappings the user removed disappear.
        xmlList.RemoveAll()

    End Sub


    ''' <summary>
    ''' Appends one column named sCol, bound to variable sVar, to the datalogger whose Name text is
    ''' sDlr. It does not look for an existing column with the same name; it relies on
    ''' CreateDatalogger having emptied ColumnList first. If the datalogger is not found, the call
    ''' does nothing.
    ''' </summary>
    Private Shared Sub CreateDataloggerColumn(ByVal xDoc As XmlDocument, _
                                      ByVal sDlr As String, _
                                      ByVal sCol As String, _
                                      ByVal sVar As String)

        Dim xmlCol, xmlName, xmlRecipe, xmlList, xmlRecipeList As XmlElement
        Dim xmlText As XmlText
        xmlRecipeList = xDoc.SelectSingleNode("DLAndRecipe/DLRecipeList")

        '-- cerca il datalogger
        xmlRecipe = xmlRecipeList.SelectSingleNode("DLRecipe[Name = """ & sDlr & """]")
        ' The DLRecipe must contain a ColumnList. CreateDatalogger adds one for new dataloggers
        ' and calls RemoveAll on the one in existing dataloggers.
        If xmlRecipe IsNot Nothing Then
            xmlList = xmlRecipe.SelectSingleNode("ColumnList")

            '-- Crea nuova colonna
            xmlCol = xDoc.CreateElement("Column")
            xmlList.AppendChild(xmlCol)

            xmlName = xDoc.CreateElement("Name")
            xmlCol.AppendChild(xmlName)
            xmlText = xDoc.CreateTextNode("text")
            xmlText.Value = sCol
            xmlName.AppendChild(xmlText)
            xmlName.SetAttribute("Variable", sVar)
            xmlName.SetAttribute("TempVar", "")
            xmlName.SetAttribute("Type", "0")
            xmlName.SetAttribute("RecipeIndex", "0")
            xmlName.SetAttribute("AddQualityCol", "0")
            xmlName.SetAttribute("QualityColName", "")
            xmlName.SetAttribute("AddTimeStampCol", "0")
            xmlName.SetAttribute("TimeStampColName", "")
            xmlName.SetAttribute("AddNumUpdatesCol", "0")
            xmlName.SetAttribute("NumUpdatesColName", "")

        End If


    End Sub

    ''' <summary>
    ''' Makes sure a project user with this name exists and has this password, then saves the
    ''' project file. An existing user, found in any group, only has its password updated. Otherwise
    ''' the user is added to group "OEE", which is created first when missing. Every path that saves
    ''' returns True; any exception, including a missing or unreadable project file, returns False.
    ''' </summary>
    Public Shared Function CreaModifica_Utente(ByVal username As String, ByVal pwd As String) As Boolean
        Dim projectDoc As New XmlDocument
        Try

            '-- Carica il file di progetto
            projectDoc.Load(projectSettings.ProjectFileInfoObj.FullName)

            '-- Cerca la utenza
            If UsrUserEsiste(username, projectDoc) Then

                '-- Assegna la password
                UsrUserSetPassword(username, pwd, projectDoc)
                ' The result of UsrUserSetPassword is not checked, so True is returned even when
                ' the user's Name has no Password attribute and nothing changed.
                projectDoc.Save(projectSettings.ProjectFileInfoObj.FullName)

                '-- Rilascia memoria
                projectDoc = Nothing

                Return True

            End If

            '-- Se non esiste crea la utenza
            If UsrGroupEsiste("OEE", projectDoc) Then
                '-- Se il gruppo esiste aggiunge utenza
                UsrUserAddNew(username, pwd, "OEE", projectDoc)
                projectDoc.Save(projectSettings.ProjectFileInfoObj.FullName)

                '-- Rilascia memoria
                projectDoc = Nothing

                Return True

            Else
                '-- Aggiunge il gruppo e utenza
                UsrGroupAddNew("OEE", projectDoc)
                ' UsrGroupAddNew creates the empty group with its UsersList, so UsrUserAddNew can
                ' append the user right away.
                UsrUserAddNew(username, pwd, "OEE", projectDoc)
                projectDoc.Save(projectSettings.ProjectFileInfoObj.FullName)

                '-- Rilascia memoria
                projectDoc = Nothing

                Return True

            End If

        Catch ex As Exception
            '-- Rilascia memoria
            projectDoc = Nothing

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces the password on the first User element anywhere in the document whose Name text
    ''' equals user. It changes nothing and returns False when the document is Nothing, when no such
    ''' user exists, or when the Name element has no Password attribute.
    ''' </summary>
    Private Shared Function UsrUserSetPassword(ByVal user As String, ByVal pwd As String _
                                    , ByRef xDoc As XmlDocument) As Boolean

        If xDoc Is Nothing Then Return False

        Dim xmlUsr, xmlName As XmlElement
        xmlUsr = xDoc.SelectSingleNode("//User[Name = """ & user & """]")
        If xmlUsr Is Nothing Then Return False

        xmlName = xmlUsr.SelectSingleNode("Name")

        ' Only an existing Password attribute is overwritten; this function never adds one.
        If xmlName.HasAttribute("Password") = False Then Return False

        xmlName.SetAttribute("Password", pwd)

        Return True

    End Function

    ''' <summary>
    ''' True when any User element anywhere in the document has a Name child equal to user; the
    ''' group the user is in is not considered.
    ''' </summary>
    Private Shared Function UsrUserEsiste(ByVal user As String _
                         , ByRef xDoc As XmlDocument) As Boolean

        If xDoc Is Nothing Then Return False

        Dim xmlUsr As XmlElement
        xmlUsr = xDoc.SelectSingleNode("//User[Name = """ & user & """]")
        If xmlUsr Is Nothing Then Return False

        Return True

    End Function

    ''' <summary>
    ''' The same kind of test for a UserGroup anywhere in the document, matched by the text of its
    ''' Name child.
    ''' </summary>
    Private Shared Function UsrGroupEsiste(ByVal group As String _
                         , ByRef xDoc As XmlDocument) As Boolean

        If xDoc Is Nothing Then Return False

        Dim xmlGrp As XmlElement
        xmlGrp = xDoc.SelectSingleNode("//UserGroup[Name = """ & group & """]")
        If xmlGrp Is Nothing Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Appends a new User under the named group's UsersList, creating the group or the UsersList
    ''' when missing. The password is stored exactly as passed, and all other user attributes are
    ''' written empty except the fixed description. It does not check for an existing user with the
    ''' same name; CreaModifica_Utente does that beforehand.
    ''' </summary>
    Private Shared Function UsrUserAddNew(ByVal username As String, ByVal pwd As String _
                                , ByVal group As String, ByRef xDoc As XmlDocument) As Boolean

        Dim xdocX As New XmlDocument
        If xDoc Is Nothing Then Return False

        xdocX = xDoc
        Dim xmlUsr, xmlName, xmlGrp, xmlTop As XmlElement
        ' Groups are expected under ProjectSettings/UserGroupsList. UsrGroupAddNew appends there
        ' too, so the second lookup after creating the group finds it.
        xmlTop = xdocX.SelectSingleNode("ProjectSettings/UserGroupsList")
        xmlGrp = xmlTop.SelectSingleNode("UserGroup[Name = """ & group & """]")
        If xmlGrp Is Nothing Then
            UsrGroupAddNew(group, xdocX)
            xmlTop = xdocX.SelectSingleNode("ProjectSettings/UserGroupsList")
            xmlGrp = xmlTop.SelectSingleNode("UserGroup[Name = """ & group & """]")
        End If

        xmlUsr = xmlGrp.SelectSingleNode("UsersList")
        ' After the list is created, it is looked up again from the group, so xmlUsr points at the
        ' element now in the document.
        If xmlUsr Is Nothing Then
            xmlUsr = xdocX.CreateElement("UsersList")
            xmlGrp.AppendChild(xmlUsr)
            xmlUsr = xmlGrp.SelectSingleNode("UsersList")
        End If

        xmlGrp = xdocX.CreateElement("User")
        xmlUsr.AppendChild(xmlGrp)

        xmlName = xdocX.CreateElement("Name")
        xmlGrp.AppendChild(xmlName)

        xmlName.InnerText = username

        xmlName.SetAttribute("Password", pwd)
        xmlName.SetAttribute("NumericPassword", "")
        xmlName.SetAttribute("Description", "OEE Odbc User")
        xmlName.SetAttribute("ExpDaysPassw", "")
        xmlName.SetAttribute("AccessLevel", "")
        xmlName.SetAttribute("Level", "")
        xmlName.SetAttribute("MobileCountryCode", "")
        xmlName.SetAttribute("MobileAreaCode", "")
        xmlName.SetAttribute("MobilePhoneNumber", "")
        xmlName.SetAttribute("VoiceCountryCode", "")
        xmlName.SetAttribute("VoiceAreaCode", "")
        xmlName.SetAttribute("VoicePhoneNumber", "")
        xmlName.SetAttribute("FaxCountryCode", "")
        xmlName.SetAttribute("FaxAreaCode", "")
        xmlName.SetAttribute("FaxPhoneNumber", "")
        xmlName.SetAttribute("MessengerRecipient", "")
        xmlName.SetAttribute("Email", "")
        xmlName.SetAttribute("AccDisabled", "")
        xmlName.SetAttribute("CannotBeChanged", "")
        xmlName.SetAttribute("LogonScript", "")
        xmlName.SetAttribute("LogoffScript", "")
        xmlName.SetAttribute("EnableAutoLogoff", "")
        xmlName.SetAttribute("AutoLogoffSecsTimeout", "")
        xmlName.SetAttribute("WebClientAutoLoggoff", "")
        xmlName.SetAttribute("Language", "")
        xmlName.SetAttribute("CannotChangePassword", "")
        xmlName.SetAttribute("TimePassword", "")
        xmlName.SetAttribute("MustChangePassword", "")

        If xmlGrp Is Nothing Then Return False

        Return True

    End Function


    ''' <summary>
    ''' Adds an empty user group with the given name under ProjectSettings/UserGroupsList, with all
    ''' attributes blank and an empty UsersList. It returns True without changes when the group
    ''' already exists, and False only for a Nothing document.
    ''' </summary>
    Private Shared Function UsrGroupAddNew(ByVal group As String _
                               , ByRef xDoc As XmlDocument) As Boolean

        If xDoc Is Nothing Then Return False

        '-- Se giá esiste non fare nulla
        If UsrGroupEsiste(group, xDoc) Then Return True

        Dim xmlGrp, xmlUsr, xmlName, xmlTop As XmlElement
        xmlTop = xDoc.SelectSingleNode("ProjectSettings/UserGroupsList")

        xmlGrp = xDoc.CreateElement("UserGroup")
        xmlTop.AppendChild(xmlGrp)

        xmlName = xDoc.CreateElement("Name")
        xmlGrp.AppendChild(xmlName)

        xmlName.InnerText = group

        xmlName.SetAttribute("Description", "")
        xmlName.SetAttribute("DefAccLevel", "")
        xmlName.SetAttribute("DefLevel", "")
        xmlName.SetAttribute("LogonScript", "")
        xmlName.SetAttribute("LogoffScript", "")
        xmlName.SetAttribute("EnableAutoLogoff", "")
        xmlName.SetAttribute("AutoLogoffSecsTimeout", "")
        xmlName.SetAttribute("WebClientAutoLoggoff", "")
        xmlName.SetAttribute("Language", "")
        xmlName.SetAttribute("ExpiringDaysPassword", "")

        ' The empty UsersList lets UsrUserAddNew append users to this group without creating the
        ' list itself.
        xmlUsr = xDoc.CreateElement("UsersList")
        xmlGrp.AppendChild(xmlUsr)

        Return True

    End Function

    ''' <summary>
    ''' Ensures the project's startup commands contain the command text stored in resources. Startup
    ''' commands are attributes of ProjectSettings/StartupCommands, each named with one leading
    ''' character followed by a number. An attribute whose value contains
    ''' script="OEE_MachineList_OEE" is overwritten in place; otherwise a new one is added after the
    ''' last. The project file is saved in both cases, and any exception returns False.
    ''' </summary>
    Public Shared Function SetStartUpCommand() As Boolean
        Dim projectDoc As New XmlDocument
        Dim lastCommand As Integer = -1

        Try
            Dim ret As Boolean = False
            '-- Carica il file di progetto
            projectDoc.Load(projectSettings.ProjectFileInfoObj.FullName)
            Dim xmlPar As XmlElement = projectDoc.SelectSingleNode("ProjectSettings/StartupCommands")

            '--find last command
            Dim attOrig As XmlAttribute
            ' lastCommand holds the number of the last attribute read, in document order. Example:
            ' attributes n0, n1 and n2 with no match give lastCommand 2, so the new attribute is
            ' "n3"; with no attributes it stays -1 and the new one is "n0". A name whose remainder
            ' is not numeric makes CInt throw, and the method returns False.
            For Each attOrig In xmlPar.Attributes
                lastCommand = CInt(attOrig.Name.Remove(0, 1))
                If attOrig.Value.Contains("script=""OEE_MachineList_OEE""") Then
                    attOrig.Value = My.Resources.movicon_StringCommand
                    ret = True
                    Exit For
                End If
            Next

            If ret = False Then
                xmlPar.SetAttribute("n" & (lastCommand + 1), My.Resources.movicon_StringCommand)
            End If
            projectDoc.Save(projectSettings.ProjectFileInfoObj.FullName)

            '-- Rilascia memoria
            projectDoc = Nothing

            Return True
        Catch ex As Exception
            '-- Rilascia memoria
            projectDoc = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the embedded script resource to
    ''' RESOURCES\&lt;ProjectName&gt;\OEE_MachineList_OEE.movbas under the project folder, replacing
    ''' any previous content. It returns False with a message when that folder does not exist, and
    ''' True otherwise. Write errors are not caught and propagate to the caller.
    ''' </summary>
    Public Shared Function WriteUpdateVarScript() As Boolean

        Dim filename As String
        Dim sStream As FileStream = Nothing
        Dim fsScript As FileInfo
        Dim oeeResourceDir As String
        Dim oeeResourceFullname As String


        oeeResourceDir = IO.Path.Combine(projectSettings.ProjectFileInfoObj.DirectoryName, "RESOURCES\" & projectSettings.ProjectName)

        If Directory.Exists(oeeResourceDir) Then
            filename = "OEE_MachineList_OEE.movbas"
            oeeResourceFullname = IO.Path.Combine(oeeResourceDir, filename)
            fsScript = New FileInfo(oeeResourceFullname)
        Else
            MsgBox(GetXmlMessage("Cartella RESOURCE non trovata nel progetto Movicon. Impossibile creare script OEE_MachineList_OEE.movbas!"), vbExclamation + vbOKOnly, "Wizard OEE")
            Return False
        End If

        ' When the file is missing, an empty one is created first; the Using block only closes the
        ' stream.
        If Not fsScript.Exists Then
            sStream = File.Create(oeeResourceFullname)
            Using sStream
                '-- Non fare nulla
            End Using

        End If

        If System.IO.File.Exists(oeeResourceFullname) = True Then

            ' A StreamWriter opened on a path truncates an existing file, so the script content
            ' fully replaces the old one.
            Using objWriter As New System.IO.StreamWriter(oeeResourceFullname)
                objWriter.Write(My.Resources.movicon_Script_OEE)
            End Using

        End If



        Return True

    End Function

    ''' <summary>
    ''' Trims the text, then replaces every run of characters other than ASCII letters and digits
    ''' with a single underscore. Examples: " Press 1-A " gives "Press_1_A" and "Line #2" gives
    ''' "Line_2". A leading symbol keeps its underscore, so "#1" gives "_1". A Nothing argument
    ''' throws on Trim.
    ''' </summary>
    Public Shared Function ValidateString(ByVal str As String) As String
        Return Regex.Replace(str.Trim, "[^0-9a-zA-Z]+", "_", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Registers the ODBC user name and password as a project user only when the ODBC settings do
    ''' not use a trusted connection. The result of CreaModifica_Utente is ignored.
    ''' </summary>
    Public Shared Sub CreateUserForDatalogger()
        If projectSettings.odbcSelectedValues.trusted_connection = False Then
            StartClass.CreaModifica_Utente(projectSettings.odbcSelectedValues.user, projectSettings.odbcSelectedValues.password)
        End If

    End Sub

    ''' <summary>
    ''' Writes one screen file per machine and a shared buttons screen into
    ''' RESOURCES\&lt;ProjectName&gt; of the project, and returns the names of the files actually
    ''' written. tipoSinottico 2 selects the 16x9 templates and 3 the 4x3 ones. Values up to 1 skip
    ''' everything, and larger values leave the template empty, so nothing is written. Each template
    ''' comes from the external resources folder when present, otherwise from the embedded
    ''' resources, and existing files are overwritten only after the user confirms.
    ''' </summary>
    Public Shared Function CreaSinottico() As List(Of String)
        Dim ListSynoptic As New List(Of String)
        Dim filename As String
        Dim fsSinottico As FileInfo
        Dim sinString As String = ""
        Dim commonButtonString As String = ""
        Dim oeeResourceDir As String
        Dim flgwrite As Boolean = False

        '-- Solo se incluso in progetto, altrimenti non fare nulla
        If 1 < projectSettings.tipoSinottico Then


            ' Precondition: maccListProperties must have been filled by Crea_DataLogger, since the
            ' loop below iterates it directly.
            oeeResourceDir = IO.Path.Combine(projectSettings.ProjectFileInfoObj.DirectoryName, "RESOURCES\" & projectSettings.ProjectName)
            If System.IO.Directory.Exists(oeeResourceDir) = False Then

                '-- Se non trova la directory Resources non effettuare il salvataggio
                MsgBox(GetXmlMessage("Cartella RESOURCE non trovata nel progetto Movicon. Impossibile creare sinottici!"), vbExclamation + vbOKOnly, "Wizard OEE")
                Return ListSynoptic
            End If


            ' The template is reloaded for every machine, so replacements made for one machine
            ' never carry over to the next.
            For Each maccProp As MaccPropertie In maccListProperties
                Select Case projectSettings.tipoSinottico
                    Case 2
                        sinString = CheckExternalPlaceHolder("OEE_Placeholder_16x9.movscr")
                        If sinString = "" Then
                            sinString = My.Resources.movicon_Sinottico1
                        End If
                    Case 3
                        sinString = CheckExternalPlaceHolder("OEE_Placeholder_4x3.movscr")
                        If sinString = "" Then
                            sinString = My.Resources.movicon_Sinottico2
                        End If

                End Select
                ' Replacement follows list order with plain String.Replace, so every occurrence of
                ' a marker is replaced. A marker with no substitution stays in the text as
                ' "@Name@".
                If sinString <> "" Then
                    For Each subst As SubstitutionItem In maccProp.substitutionList
                        sinString = sinString.Replace(subst.marker, subst.varname)
                    Next
                    filename = IO.Path.Combine(oeeResourceDir, maccProp.oeeName & ".movscr")
                    fsSinottico = New FileInfo(filename)
                    flgwrite = False

                    ' A declined overwrite leaves the old file in place and keeps its name out of
                    ' the returned list. A write exception is shown and likewise not listed.
                    If fsSinottico.Exists Then
                        If MsgBox(String.Format(GetXmlMessage("Sinottico {0} esistente. Sovrascivere?"), fsSinottico.Name), vbYesNo, "Wizard OEE") = vbYes Then
                            flgwrite = True
                        End If
                    Else
                        flgwrite = True
                    End If

                    If flgwrite Then

                        Try


                            Using sw As New StreamWriter(filename)
                                sw.Write(sinString)
                                ListSynoptic.Add(maccProp.oeeName & ".movscr")
                            End Using
                        Catch ex As Exception
                            MsgBox(GetXmlMessage("Creazione sinottico -> Eccezione: ") & ex.Message, vbOKOnly, "Wizard OEE")
                        End Try
                    End If
                End If
            Next

            '-- Aggiunge CommonButtons.movscr

            Select Case projectSettings.tipoSinottico
                ' The common buttons screen has its own templates, chosen by the same
                ' tipoSinottico values.
                Case 2
                    commonButtonString = CheckExternalPlaceHolder("OEE_CommonButtons_16x9.movscr")
                    If commonButtonString = "" Then
                        commonButtonString = My.Resources.movicon_SinotticoCommonButtons1
                    End If
                Case 3
                    commonButtonString = CheckExternalPlaceHolder("OEE_CommonButtons_4x3.movscr")
                    If commonButtonString = "" Then
                        commonButtonString = My.Resources.movicon_SinotticoCommonButtons2
                    End If
            End Select

            ' @SynopticHome@ is taken from the project's StartupSynoptic. When that is empty, the
            ' first machine's screen becomes the startup screen and is saved into the project
            ' file. If the project file cannot be read, the marker is replaced by an empty string.
            If commonButtonString <> "" Then
                '-- Estrae dal file Movicon la prima macchina da associare come sinottico StartUp
                Dim mpr As XmlDocument = New XmlDocument
                Dim startupSynoptic As String = ""
                Dim actualSubstitution As SubstitutionItem

                Try
                    mpr.Load(projectSettings.ProjectFileInfoObj.FullName)

                    '-- Imposta il sinottico iniziale
                    Dim xmlTop As XmlElement = mpr.SelectSingleNode("ProjectSettings/ProjectExecution")
                    startupSynoptic = xmlTop.GetAttribute("StartupSynoptic")
                    If startupSynoptic = "" Then
                        If maccListProperties.Count > 0 Then
                            '-- Imposta il valore di default al primo synoptico della lista.
                            startupSynoptic = maccListProperties(0).oeeName

                            xmlTop.SetAttribute("StartupSynoptic", startupSynoptic)
                            mpr.Save(projectSettings.ProjectFileInfoObj.FullName)

                        End If
                    End If


                Catch ex As Exception
                    mpr = Nothing
                    startupSynoptic = ""
                End Try

                ' A new @SynopticHome@ item is appended on every call. Since String.Replace
                ' removes the marker the first time it matches, the earliest item in the list is
                ' the one that takes effect.
                actualSubstitution = New SubstitutionItem("@SynopticHome@", startupSynoptic)
                If CommonSubstitutionlist Is Nothing Then
                    CommonSubstitutionlist = New List(Of SubstitutionItem)
                End If
                '-- aggiungi l'oggetto substitution
                CommonSubstitutionlist.Add(actualSubstitution)

                '-- Sostituisci la lista dei campi
                For Each subst As SubstitutionItem In CommonSubstitutionlist
                    ' Report link markers are replaced here only if EditReportSolution has already
                    ' added them to the shared list.
                    commonButtonString = commonButtonString.Replace(subst.marker, subst.varname)
                Next

                ' The file name does not depend on the aspect chosen, so switching tipoSinottico
                ' targets the same file, again subject to confirmation.
                filename = IO.Path.Combine(oeeResourceDir, "OEE_CommonButtons.movscr")
                fsSinottico = New FileInfo(filename)
                flgwrite = False

                If fsSinottico.Exists Then
                    If MsgBox(String.Format(GetXmlMessage("Sinottico {0} esistente. Sovrascivere?"), fsSinottico.Name), vbYesNo, "Wizard OEE") = vbYes Then
                        flgwrite = True
                    End If
                Else
                    flgwrite = True
                End If

                If flgwrite Then

                    Try


                        Using sw As New StreamWriter(filename)
                            sw.Write(commonButtonString)
                            ListSynoptic.Add("OEE_CommonButtons.movscr")
                        End Using
                    Catch ex As Exception
                        MsgBox(GetXmlMessage("Creazione sinottico -> Eccezione: ") & ex.Message, vbOKOnly, "Wizard OEE")
                    End Try
                End If

            End If

        End If

        Return ListSynoptic


    End Function

    ''' <summary>
    ''' Fills the TagMovicon column of each machine's IOTable from an existing datalogger file, so
    ''' the wizard can show mappings made in an earlier run. For machine i, it looks in datalogger
    ''' "OEE_&lt;NomeValidato&gt;" for a column whose Name text equals the row's NomeCampo and
    ''' copies that column's Variable attribute. Rows without a matching column keep their current
    ''' value. An error on one row is ignored and the next row continues.
    ''' </summary>
    Public Shared Sub CompilaIOesistenti()
        Dim rowio As DataRow
        Dim nodo As XmlElement
        Dim i As Integer
        Dim RecDB As String
        Dim fDataloggerDb As FileInfo
        Dim doc As New XmlDocument
        Dim dataLoggerName = ""
        Dim fieldId As String = ""
        Dim xmlQuery As String
        Dim tempMacc As MaccSettings

        ' Nothing to do without machines; IOTable is indexed by the same i below.
        If macchList.Count < 1 Then
            Return
        End If

        For i = 0 To macchList.Count - 1
            tempMacc = macchList(i)

            dataLoggerName = "OEE_" & tempMacc.NomeValidato


            '-- Aggiorno lista RTDB
            RecDB = IO.Path.Combine(projectSettings.ProjectFileInfoObj.DirectoryName, projectSettings.ProjectName & ".movdlrec")
            fDataloggerDb = New FileInfo(RecDB)
            ' The file is reloaded for each machine; when it does not exist, no row is changed.
            If fDataloggerDb.Exists Then
                doc.Load(fDataloggerDb.FullName)
                For Each rowio In IOTable(i).Rows
                    Try
                        fieldId = rowio.Item("NomeCampo").ToString.Trim
                        ' For example, dataLoggerName "OEE_Press1" and field "Speed" give
                        ' DLAndRecipe/DLRecipeList/DLRecipe[Name="OEE_Press1"]/ColumnList/Column[Name="Speed"]/Name.
                        xmlQuery = "DLAndRecipe/DLRecipeList/DLRecipe[Name=""" & dataLoggerName & """]/ColumnList/Column[Name=""" & fieldId & """]/Name"
                        nodo = doc.SelectSingleNode(xmlQuery)
                        If Not nodo Is Nothing Then
                            rowio.Item("TagMovicon") = nodo.GetAttribute("Variable")
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prepares the reports project. It picks the language and tool version, copies the report
    ''' sources into an OEE_Reports folder next to the project, and points the data source and the
    ''' Release deployment target at the configured database server. It also adds the report link
    ''' markers for the common buttons screen and writes a PublishReport.cmd script. An unsupported
    ''' sqlVersion or a missing source folder returns False before anything is copied; exceptions
    ''' after that are shown in a message box.
    ''' </summary>
    Public Shared Function EditReportSolution() As Boolean

        Dim fsOeeDeploy As FileInfo
        Dim ReportResDirName As String = ""
        Dim ReportProgDirName As String = ""
        Dim ReportsPath = "Reports_"
        Dim ReportsDir As DirectoryInfo
        Dim ReportsPrgDir As DirectoryInfo
        Dim sStream As FileStream = Nothing
        Dim reportsPublished As Boolean = False
        Dim deployCmd As String = ""
        Dim vsName As String = ""
        Dim vsVers As String = ""
        Dim dbServerName As String = ""
        Dim dbServerTmp As String = ""
        Dim strSplit() As String
        Dim rdsDocument As New XmlDocument
        Dim rptDocument As New XmlDocument
        Dim filename As String
        Dim reportServerUrl As String = ""
        Dim langID As String = ""
        Dim oeeResourceName As String = ""
        Dim lingua As Integer
        Dim lingualRes As String = ""
        Dim perfreport As String = ""

        ' The language number comes from the message file entry "Lingua Soltario": 2 selects ENG,
        ' and any other number selects ITA. The entry must translate to a number. Without the
        ' message file, the key itself is returned and CInt throws, outside any Try.
        lingua = CInt(GetXmlMessage("Lingua Soltario"))
        If lingua = 2 Then
            langID = "ENG"
        Else
            langID = "ITA"
        End If

        ' sqlVersion picks both the registry subkey version (vsName) and the suffix of the source
        ' folder name (vsVers). Versions 11 and 12 share the subkey but use different folders.
        Select Case projectSettings.sqlVersion
            Case 10 '2008
                vsName = "9.0"
                vsVers = "2008"
            Case 11 '2012
                vsName = "10.0"
                vsVers = "2012"
            Case 12 '2014
                vsName = "10.0"
                vsVers = "2014"
            Case Else
                MsgBox(GetXmlMessage("File devenv.exe non trovato. Impossibile effettuare la pubblicazione dei Reports!"), vbExclamation + vbOKOnly, "Wizard OEE")
                projectSettings.deployReport = False
                Return False

        End Select

        '-- Trova l'ubicazione di Visual Studio dal Registry
        Dim sSubkey As String
        sSubkey = String.Format("SOFTWARE\\Microsoft\\VisualStudio\\{0}", vsName)
        Dim devenvPath As String = ""
        ' OpenSubKey with a single argument opens the key read-only under the local machine hive;
        ' InstallDir is expected to end with a separator, since the executable name is appended
        ' directly.
        Dim regKey = My.Computer.Registry.LocalMachine.OpenSubKey(sSubkey)
        If Not regKey Is Nothing Then
            devenvPath = regKey.GetValue("InstallDir")

        End If

        ' When the registry key is missing, devenvPath stays "" rather than Nothing. The command
        ' is then built around a bare "devenv.exe". It stays empty only when the key exists but
        ' has no InstallDir value.
        If Not devenvPath Is Nothing Then
            devenvPath &= "devenv.exe"
            projectSettings.deployExe = devenvPath
            ' The solution and log paths in this command are relative, so it works only when run
            ' from the OEE_Reports folder, which is where PublishReport.cmd is written.
            deployCmd = """" & devenvPath & """ /deploy Release "".\Reports.sln"" /out "".\log.txt"""
        End If

        oeeResourceName = GetXmlMessage("OeeResources")
        ' Example: with OeeResources translating to itself, language ENG and vsVers 2012, the
        ' source folder is <exe folder>\OeeResources\Reports_ENG_2012.
        ReportResDirName = My.Application.Info.DirectoryPath & System.IO.Path.DirectorySeparatorChar & oeeResourceName & System.IO.Path.DirectorySeparatorChar & ReportsPath & langID & "_" & vsVers
        ReportsDir = New DirectoryInfo(ReportResDirName)

        If Not ReportsDir.Exists Then
            If projectSettings.deployReport = True Then

                MsgBox(String.Format(GetXmlMessage("Cartella Reports: {0} non trovata. Impossibile effettuare la pubblicazione dei Reports!"), ReportResDirName), vbExclamation + vbOKOnly, "Wizard OEE")
                projectSettings.deployReport = False
            Else

                MsgBox(String.Format(GetXmlMessage("Cartella Reports: {0} non trovata. Impossibile creare lo script per la pubblicazione manuale dei Reports!"), ReportResDirName), vbExclamation + vbOKOnly, "Wizard OEE")
            End If
            Return False
        End If
        ReportProgDirName = projectSettings.ProjectFileInfoObj.DirectoryName & System.IO.Path.DirectorySeparatorChar & "OEE_Reports"

        ReportsPrgDir = New DirectoryInfo(ReportProgDirName)
        Dim ReportsSubdPrgDir = New DirectoryInfo(System.IO.Path.Combine(ReportsPrgDir.FullName, "Reports"))

        Try

            ' Only the Reports subfolder is cleared before copying. Other content of OEE_Reports
            ' stays, and copied files overwrite files with the same name.
            If ReportsPrgDir.Exists AndAlso ReportsSubdPrgDir.Exists Then
                DirectoryDelete(ReportsSubdPrgDir.FullName)
            End If

            If Not ReportsPrgDir.Exists Then
                ReportsPrgDir.Create()
            End If

            If Not ReportsSubdPrgDir.Exists Then
                ReportsSubdPrgDir.Create()
            End If

            ' The whole source tree is copied into OEE_Reports, and the edits below target the
            ' copy in its Reports subfolder.
            DirectoryCopy(ReportsDir.FullName, ReportsPrgDir.FullName, True, True)

            '-- Edita DataSource
            filename = IO.Path.Combine(ReportsPrgDir.FullName, "Reports" & System.IO.Path.DirectorySeparatorChar & GetXmlMessage("DataSource_Performance.rds"))
            rdsDocument.Load(filename)
            ' The connect string is rebuilt from the server instance and database name only; any
            ' other parts of the original string are dropped.
            dbServerTmp = "Data Source=" & projectSettings.dbServerInstance & ";Initial Catalog=" & projectSettings.dbName


            Dim xmlEle As XmlElement
            xmlEle = rdsDocument.SelectSingleNode("/RptDataSource/ConnectionProperties/ConnectString")
            If Not xmlEle Is Nothing Then
                xmlEle.InnerText = dbServerTmp
            End If

            Try
                rdsDocument.Save(filename)
            Catch ex As Exception
                MsgBox(GetXmlMessage("Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
            End Try


            filename = IO.Path.Combine(ReportsPrgDir.FullName, "Reports" & System.IO.Path.DirectorySeparatorChar & "Reports_" & langID & ".rptproj")
            rptDocument.Load(filename)
            xmlEle = rptDocument.SelectSingleNode("Project/Configurations/Configuration[Name=""Release""]/Options/TargetServerURL")

            ' The instance text is split at "\": the first part is the host and the second is the
            ' named instance. Example: "SRV\SQLEXPRESS" gives host SRV with
            ' ReportServer_SQLEXPRESS for deployment and Reports_SQLEXPRESS for links, while "SRV"
            ' alone gives ReportServer and Reports. Any host containing "local", such as
            ' "(local)", becomes localhost.
            strSplit = projectSettings.dbServerInstance.Split("\")
            dbServerName = strSplit(0)
            If dbServerName.ToLower().Contains("local") Then
                dbServerName = "localhost"
            End If

            If strSplit.Count > 1 Then
                dbServerTmp = strSplit(1)

                reportServerUrl = "http://" & dbServerName & "/ReportServer_" & dbServerTmp
                perfreport = "http://" & dbServerName & "/Reports_" & dbServerTmp
            Else
                reportServerUrl = "http://" & dbServerName & "/ReportServer"
                perfreport = "http://" & dbServerName & "/Reports"
            End If
            projectSettings.deployCommand = deployCmd
            ' Unlike deployCmd, the stored arguments use the full OEE_Reports path, so they work
            ' from any working directory.
            projectSettings.deployExeArguments = " /deploy Release """ & ReportsPrgDir.FullName & "\Reports.sln"" /out """ & ReportsPrgDir.FullName & "\log.txt"""

            'Aggiorna i link per costruire i sinottici
            Dim linkPerf1 As New SubstitutionItem("@OEE_Report_OEE_Detail@", perfreport & String.Format(GetXmlMessage("OEE_Report_OEE_Detail"), langID))
            ' Each link is the report portal base plus a path from the message file, formatted
            ' with the language code. CreaSinottico uses these markers on the common buttons
            ' screen, and calling this method again appends another set.
            Dim linkPerf2 As New SubstitutionItem("@OEE_Report_OEE_Summary@", perfreport & String.Format(GetXmlMessage("OEE_Report_OEE_Summary"), langID))
            Dim linkPerf3 As New SubstitutionItem("@OEE_Report_Summary@", perfreport & String.Format(GetXmlMessage("OEE_Report_Summary"), langID))

            If StartClass.CommonSubstitutionlist Is Nothing Then
                StartClass.CommonSubstitutionlist = New List(Of SubstitutionItem)
            End If
            '-- aggiungi l'oggetto substitution
            StartClass.CommonSubstitutionlist.Add(linkPerf1)
            StartClass.CommonSubstitutionlist.Add(linkPerf2)
            StartClass.CommonSubstitutionlist.Add(linkPerf3)

            '-- edita rpt project
            If Not xmlEle Is Nothing Then
                xmlEle.InnerText = reportServerUrl
            End If

            ' The report folder on the server becomes OEE_Performance/<language>, while data
            ' sources go to OEE_Performance, which both languages share.
            xmlEle = rptDocument.SelectSingleNode("Project/Configurations/Configuration[Name=""Release""]/Options/TargetFolder")
            lingualRes = "OEE_Performance/" & langID
            If Not xmlEle Is Nothing Then
                xmlEle.InnerText = lingualRes
            End If

            xmlEle = rptDocument.SelectSingleNode("Project/Configurations/Configuration[Name=""Release""]/Options/TargetDataSourceFolder")
            lingualRes = "OEE_Performance"
            If Not xmlEle Is Nothing Then
                xmlEle.InnerText = lingualRes
            End If

            '-- salva file rpt project
            Try
                rptDocument.Save(filename)
            Catch ex As Exception
                MsgBox(GetXmlMessage("Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
            End Try


            ' The script is written only when a deploy command was built, and an existing
            ' PublishReport.cmd is overwritten.
            If deployCmd <> "" Then
                fsOeeDeploy = New FileInfo(System.IO.Path.Combine(ReportsPrgDir.FullName, "PublishReport.cmd"))

                If Not fsOeeDeploy.Exists Then
                    sStream = File.Create(fsOeeDeploy.FullName)
                    Using sStream
                        '-- Non fare nulla
                    End Using

                End If

                If System.IO.File.Exists(fsOeeDeploy.FullName) = True Then

                    Using objWriter As New System.IO.StreamWriter(fsOeeDeploy.FullName)
                        objWriter.Write(deployCmd)
                    End Using

                End If

            End If
        Catch ex As Exception

            MsgBox(GetXmlMessage("Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")
        End Try

        Return reportsPublished

    End Function

    ''' <summary>
    ''' Deletes a folder tree, clearing attributes first because File.Delete fails on read-only
    ''' files. Errors inside the loop are shown and swallowed, so EditReportSolution continues with
    ''' a partly cleared folder.
    ''' </summary>
    Private Shared Sub DirectoryDelete(ByVal sDirToDelete As String)
        Dim sFile As String
        Dim sDir As String

        Dim sFiles() As String = IO.Directory.GetFiles(sDirToDelete)
        Dim sSubDirs() As String = IO.Directory.GetDirectories(sDirToDelete)

        Try
            For Each sFile In sFiles
                IO.File.SetAttributes(sFile, IO.FileAttributes.Normal)
                IO.File.Delete(sFile)
            Next
            For Each sDir In sSubDirs
                DirectoryDelete(sDir)
            Next
            ' The recursive Delete removes the folder itself together with anything still left in
            ' it.
            IO.Directory.Delete(sDirToDelete, True)

        Catch ex As Exception
            MsgBox("DirectoryDelete: " & GetXmlMessage("Eccezione: ") & ex.Message, vbExclamation + vbOKOnly, "Wizard OEE")

        End Try

    End Sub

    ''' <summary>
    ''' Copies the files of sourceDirName into destDirName, creating the destination, and recurses
    ''' into subfolders when copySubDirs is True. Files are copied with the overwrite flag. Files
    ''' already in the destination but absent from the source are left in place. A missing source
    ''' throws DirectoryNotFoundException, which EditReportSolution catches.
    ''' </summary>
    Private Shared Sub DirectoryCopy( _
        ByVal sourceDirName As String, _
        ByVal destDirName As String, _
        ByVal copySubDirs As Boolean, _
        ByVal overwrite As Boolean)

        ' Get the subdirectories for the specified directory.
        Dim dir As New DirectoryInfo(sourceDirName)
        Dim dirs As DirectoryInfo() = dir.GetDirectories()

        If Not dir.Exists Then
            Throw New DirectoryNotFoundException( _
                "Source directory does not exist or could not be found: " & sourceDirName)
        End If

        ' If the destination directory doesn't exist, create it.
        If Not Directory.Exists(destDirName) Then
            Directory.CreateDirectory(destDirName)
        End If

        ' Get the files in the directory and copy them to the new location.
        Dim files As FileInfo() = dir.GetFiles()
        For Each file As FileInfo In files
            Dim temppath As String = Path.Combine(destDirName, file.Name)
            ' With overwrite False, an existing destination file makes CopyTo throw and stops the
            ' copy at that file.
            file.CopyTo(temppath, overwrite)
        Next

        ' If copying subdirectories, copy them and their contents to new location.
        If copySubDirs Then
            ' The same flags are passed down, so the whole subtree is mirrored with one overwrite
            ' policy.
            For Each subdir As DirectoryInfo In dirs
                Dim temppath As String = Path.Combine(destDirName, subdir.Name)
                DirectoryCopy(subdir.FullName, temppath, copySubDirs, overwrite)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the text of an override template from the OeeResources folder next to the
    ''' executable, or an empty string when the file is missing or cannot be read. Callers treat
    ''' empty as "use the embedded template", so an override file that exists but is empty also
    ''' falls back to the embedded one.
    ''' </summary>
    Private Shared Function CheckExternalPlaceHolder(ByVal filename As String) As String
        Dim sinFile As New FileInfo(Path.Combine(My.Application.Info.DirectoryPath, GetXmlMessage("OeeResources") & System.IO.Path.DirectorySeparatorChar & filename))

        If sinFile.Exists Then
            Try
                Using objReader As New System.IO.StreamReader(sinFile.FullName)
                    Return objReader.ReadToEnd
                End Using

            Catch ex As Exception

                Return ""
            End Try
        Else
            Return ""
        End If
    End Function

End Class
