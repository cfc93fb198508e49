Imports System.IO
Imports System.Math

''' <summary>
''' Drives one attached waveform module through the EPS. It detects the module type from the
''' module's EEPROM, applies that type's control-bit sequences, and corrects target voltages from
''' the stored calibration.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), _
 System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsPulseModule

   Private Const ErrModID As String = "clsPulseModule"

   'Old style EEPROM Field List
   Public Enum PMOLDEEFLDS As Short
      BRDID = 0
      BRDREV = 1
      BRDSN = 2
      BRDRESERVED1 = 3
      BRDRESERVED2 = 4
      BRDRESERVED3 = 5
      BRDRESERVED4 = 6
      BRDRESERVED5 = 7
      BRDRESERVED6 = 8
      BRDRESERVED7 = 9
      BRDRESERVED8 = 10
      BRDRESERVED9 = 11
      BRDRESERVED10 = 12
      BRDRESERVED11 = 13
      BRDRESERVED12 = 14
      BRDRESERVED13 = 15
      BRDRESERVED14 = 16
      BRDRESERVED15 = 17
      BRDRESERVED16 = 18
      BRDRESERVED17 = 19
      BRDRESERVED18 = 20
      BRDRESERVED19 = 21
      BRDRESERVED20 = 22
      BRDRESERVED21 = 23
      BRDTC = 24
      BRDCRC = 25
   End Enum

   'Default Pulse Module EEPROM Field List
   Public Enum PMDEFEEFLDS As Short
      BRDID = 0
      BRDREV = 1
      BRDSN = 2
      BRDTC = 3
      BRDCRC = 4
   End Enum

   'New Style Pulse Module EEPROM Field List
   Public Enum PMNEWEEFLDS As Short
      BRDID = 0
      BRDREV = 1
      BRDSN = 2
      BRDTC = 3
      BRDCRC = 4
      resoffs = 5
      LowPosOffs = 6
      LowPosSlp = 7
      HighPosOffs = 8
      HighPosSlp = 9
      LowNegOffs = 10
      LowNegSlp = 11
      HighNegOffs = 12
      HighNegSlp = 13
   End Enum

#Region " Events "
   Public Event UpdateUserFeedback(ByRef state As String, ByRef prg As Short)

#End Region

#Region " Public Variables "
   Public PulseModEE As clsEEPROM
   Public EPS As clsEPS

#End Region

#Region " Private Variables "
   Private DCDMRanges(2, 3) As Single
   Private mvarPresent As Boolean
#End Region

#Region " Public instancing variables - Set these before calling 'START' "

   ''' <summary>
   ''' Stored and restored through Abs, so it is never negative after a save or a restore.
   ''' </summary>
   Public AllowCheckEEPROM As Short = 1

   Private _NewPulseModule As Boolean = True
   ''' <summary>
   ''' Chooses which field layout FirePulse reads the time constant from (index 3 or 24). It must
   ''' agree with the layout that PulseModEE was built with.
   ''' </summary>
   Public Property NewPulseModule() As Boolean
      Get
         Return _NewPulseModule
      End Get
      Set(ByVal Value As Boolean)
         _NewPulseModule = Value
      End Set
   End Property

   'Pulse Module type (HBM, MM, EPS-HBM, EPS-MM, EPS-DCDM)
   Private _PulseModuleType As String = ""
   Public Property PulseModuleType() As String
      Get
         Return _PulseModuleType
      End Get
      Set(ByVal Value As String)
         _PulseModuleType = Value
      End Set
   End Property

#End Region

   Public Sub StoreParameters()
      Dim ParamDS As New System.Data.DataSet("SideField")

      Try
         ParamDS.Tables.Add("Setting")
         ParamDS.Tables(0).Columns.Add("Name")
         ParamDS.Tables(0).Columns(0).ColumnMapping = MappingType.Attribute
         ParamDS.Tables(0).Columns.Add("Value")
         ParamDS.Tables(0).Columns(1).ColumnMapping = MappingType.Attribute

         ' Store and Restore must agree on the dataset, table and column names and on the
         ' attribute mapping, or the saved value is not found on read.
         ParamDS.Tables(0).Rows.Add(New Object() {"AllowCheckEEPROM", Abs(AllowCheckEEPROM)})

         'Save parameter settings
         ParamDS.WriteXml(AppDataPath & "\EPS100Lib Parameters.xml")
      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "StoreParameters")
      End Try

   End Sub

   Public Sub RestoreParameters()
      Dim ParamDS As New System.Data.DataSet("SideField")
      Dim filn As String

      Try
         ParamDS.Tables.Add("Setting")
         ParamDS.Tables(0).Columns.Add("Name")
         ParamDS.Tables(0).Columns(0).ColumnMapping = MappingType.Attribute
         ParamDS.Tables(0).Columns.Add("Value")
         ParamDS.Tables(0).Columns(1).ColumnMapping = MappingType.Attribute
         filn = AppDataPath & "\EPS100Lib Parameters.xml"

         'Read parameter settings file if it exists
         If File.Exists(filn) Then
            ParamDS.ReadXml(filn, XmlReadMode.Auto)
            With ParamDS.Tables(0)
               ' The value changes only if Short.Parse succeeds. A missing row keeps the current
               ' value. A non-numeric value raises and leaves it as it was.
               AllowCheckEEPROM = Abs(Short.Parse(ExtractField(ParamDS.Tables(0), "AllowCheckEEPROM", AllowCheckEEPROM)))
            End With
         End If

      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "RestoreParameters")
      End Try

   End Sub

   'Extracts the value of 'nme' passed to it from the dtable passed to it
   Private Function ExtractField(ByVal dtable As DataTable, ByVal nme As String, ByVal DefParam As Object) As String
      Dim xlat() As DataRow

      ' The first matching row wins if the file holds duplicates.
      xlat = dtable.Select("Name='" & nme & "'")

      If UBound(xlat) >= 0 Then
         ExtractField = xlat(0)(1).ToString
      Else
         ExtractField = DefParam.ToString
      End If

   End Function

   Public Sub Initialize(ByRef lEPS As clsEPS)
      Dim Retry As Boolean

      Try
         EPS = lEPS

         InitDefaultEEPROM()

         ' The default layout is read first only to get the board ID in field 0. The EEPROM is
         ' then rebuilt with the matching layout and read again, so the later fields land on the
         ' right indexes.
         Do
            Retry = False

            'Attempt to read Pulse Module EEPROM
            PulseModEE.EEReceive()

            'First field is body constant
            PulseModuleType = PulseModEE.EEGetReadField(PMDEFEEFLDS.BRDID)

            Select Case PulseModuleType

               Case "HBM", "MM"
                  'This is an older pulse module
                  NewPulseModule = False
                  InitOldModuleEEPROM()
                  'Read old EEPROM
                  PulseModEE.EEReceive()
                  'Save old read values to EEPROM write fields
                  PulseModEE.EEImageCopyReadToWrite()
                  mvarPresent = True
                  RaiseEvent UpdateUserFeedback("Old Style '" & PulseModuleType & "' Detected", 0)

               Case "EPS-HBM", "EPS-MM", "EPS-DCDM"
                  'This is a newer pulse module with the updated VCC divider
                  NewPulseModule = True
                  InitNewModuleEEPROM()
                  PulseModEE.EEReceive()
                  PulseModEE.EEImageCopyReadToWrite()
                  mvarPresent = True
                  RaiseEvent UpdateUserFeedback("New Style '" & PulseModuleType & "' Detected", 0)

               ' Retry repeats detection. Cancel leaves Present False and the type empty. Restore
               ' and PrepareForQST still run, and PrepareForQST then sets no bits.
               Case Else
                  mvarPresent = False
                  PulseModuleType = ""
                  If gUserMsgBox("Could not detect Waveform Module, please verify cable connection " & _
                                 "between EPS-100 and Waveform Module", MsgBoxStyle.RetryCancel, "EPS100Lib") = MsgBoxResult.Retry Then
                     Retry = True
                  End If
            End Select

         Loop While Retry

         RestoreParameters()
         PrepareForQST()

      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "Initialize")
      End Try

   End Sub

   Public ReadOnly Property Present() As Boolean
      Get
         Present = mvarPresent
      End Get
   End Property

   Public Sub InitDefaultEEPROM()

      Try
         ' Only field 0 matters here. CRCField 4 follows the new-style layout.
         PulseModEE = New clsEEPROM(3, 0, 2)

         'This function sets the ID field only for now.
         With PulseModEE
            .ID = "EPS Pulse Module EEPROM"
            .AddItem("Board ID", "EPS-DCDM")
            .AddItem("Board Rev.", "A-A")
            .AddItem("Board SN.", "001")
            .AddItem("Time Const mS", "10")
            .AddItem("CRC", "0")
            .AddItem("Res Offset", "0")
            .DAQobj = EPS.DAQobj
            .CRCField = PMDEFEEFLDS.BRDCRC
         End With

      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "InitDefaultEEPROM")
      End Try

   End Sub

   Public Sub InitNewModuleEEPROM()

      Try
         PulseModEE = New clsEEPROM(3, 0, 2)

         'This function sets the ID field only for now.
         With PulseModEE
            .ID = "EPS Pulse Module EEPROM"
            .AddItem("Board ID", "EPS-DCDM")
            .AddItem("Board Rev.", "A-A")
            .AddItem("Board SN.", "001")
            .AddItem("Time Const ms", "10")
            .AddItem("CRC", "0")
            .AddItem("Res Offset", "0")
            .AddItem("LowPos Offset", "0")
            .AddItem("LowPos Slope", "1")
            .AddItem("HighPos Offset", "0")
            .AddItem("HighPos Slope", "1")
            .AddItem("LowNeg Offset", "0")
            .AddItem("LowNeg Slope", "1")
            .AddItem("HighNeg Offset", "0")
            .AddItem("HighNeg Slope", "1")
            .DAQobj = EPS.DAQobj
            .CRCField = PMNEWEEFLDS.BRDCRC
         End With

      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "InitNewModuleEEPROM")
      End Try

   End Sub

   Public Sub InitOldModuleEEPROM()

      Try
         PulseModEE = New clsEEPROM(3, 0, 2)

         'This function sets the ID field only for now.
         With PulseModEE
            .ID = "EPS Pulse Module EEPROM"
            .AddItem("Board ID", "EPS-CDM")
            .AddItem("Board Rev.", "A-A")
            .AddItem("Board SN.", "001")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Reserved", "0")
            .AddItem("Time Const mS", "10")
            .AddItem("CRC", "0")
            .CRCField = PMOLDEEFLDS.BRDCRC
            .DAQobj = EPS.DAQobj
         End With

      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "InitOldModuleEEPROM")
      End Try

   End Sub

   Public Sub Sweep(ByVal Strt As Single, ByVal Stp As Single, ByVal Inc As Single, ByVal Iter As Integer)
      ' Decimal, so that increments such as 0.1 add up exactly and the stop value is fired too.
      Dim CurntTarget As Decimal

      'Sweeps from Strt volts to Stp volts in Inc volt increments firing Iter times

      Try
         ' this is needed so positive incs can be used for both pos slopes and neg slopes
         If Stp > Strt Then Inc = Abs(Inc)
         If Stp < Strt Then Inc = -Abs(Inc)

         For CurntTarget = Strt To Stp Step Inc

            ' iterate on each voltage level
            EPS.Voltage = CurntTarget
            FirePulse(Iter)

         Next CurntTarget

      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "Sweep")
      End Try

   End Sub

   Public Sub PrepareForQST()

      Try
         'Prepares the Pulse Module for QST
         Select Case PulseModuleType
            Case "HBM", "MM" 'These are older oscilloscope modules
               ' For these modules, bit 2 is raised before the other writes and cleared after
               ' them.
               EPS(2) = 1
               EPS(4) = 0
               EPS(7) = 0
               EPS(5) = 0
               EPS(3) = 0
               EPS(8) = 0
               EPS(2) = 0
               GtimerWait(5)

            Case "EPS-DCDM" 'A newer Dual Cycle Divider Module
               'Check EEPROM to determine whether this is CDM or DCDM Board
               If Asc(Left(PulseModEE.EEGetReadField(PMNEWEEFLDS.BRDREV), 1)) >= Asc("C") Then
                  'This board is a DCDM
                  'These settings are obtained from Quick Start Tool
                  GtimerWait(500) 'Pause here for the EPS to charge up the superconductor.
                  ' Each bit write is followed by GtimerWait(5), so writes are spaced and applied
                  ' in the listed order.
                  EPS(4) = 1
                  GtimerWait(5)
                  EPS(6) = 1
                  GtimerWait(5)
                  EPS(2) = 0
                  GtimerWait(5)
                  EPS(8) = 1
                  GtimerWait(5)
               Else
                  'This board is a CDM
                  EPS(3) = 0
                  GtimerWait(5)
                  EPS(4) = 0
                  GtimerWait(5)
                  EPS(2) = 0
                  GtimerWait(5)
                  EPS(8) = 0
                  GtimerWait(5)
                  EPS(5) = 1
                  GtimerWait(5)
                  EPS(7) = 1
                  GtimerWait(5)
                  EPS(6) = 0
                  GtimerWait(5)
                  EPS(1) = 0
                  GtimerWait(5)
               End If

            Case "EPS-HBM", "EPS-MM"
               'Reset the Master disable and Latch (Amplitude and Pulse Control) bits
               EPS(6) = 0
               GtimerWait(5)
               EPS(5) = 0
               GtimerWait(5)
               EPS(1) = 0
               GtimerWait(5)
               EPS(8) = 0
               GtimerWait(5)

            Case Else
               ' don't do anything

         End Select

      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "PrepareForQST")
      End Try

   End Sub

   Public Sub PrepareForFire()

      Try
         'Enables the EPS Pass Transistors in preparation for firing of pulse
         EPS.DAQobj.SetRegBits(clsDAQCom.REGADDR.REGCTL, clsDAQCom.CTLREG.RLEN, 1, 1)

         'Prepares the Pulse Module for firing
         Select Case PulseModuleType

            Case "HBM", "MM" 'These are older oscilloscope modules
               EPS(2) = 1
               EPS(3) = 1
               EPS(5) = 1
               EPS(7) = 1
               EPS(4) = 1
               EPS(8) = 1
               EPS(2) = 0
               GtimerWait(5)

            Case "EPS-DCDM" 'This is the Dual Capacitor Divider Module
               'Check EEPROM to determine whether this is CDM or DCDM Board
               If Asc(Left(PulseModEE.EEGetReadField(PMNEWEEFLDS.BRDREV), 1)) >= Asc("C") Then
                  EPS(2) = 1
                  GtimerWait(5)
                  EPS(4) = 0
                  GtimerWait(5)
                  EPS(8) = 1
                  GtimerWait(5)
               Else
                  EPS(4) = 0
                  GtimerWait(5)
                  EPS(3) = 0
                  GtimerWait(5)
                  EPS(2) = 0
                  GtimerWait(5)
                  EPS(1) = 1
                  GtimerWait(5)
                  EPS(6) = 1
                  GtimerWait(5)
                  EPS(7) = 0
                  GtimerWait(5)
                  EPS(5) = 0
                  GtimerWait(5)
                  EPS(8) = 1
                  GtimerWait(5)
               End If
            Case "EPS-HBM", "EPS-MM" 'These are newer semi-ratiometric pulse modules
               EPS(8) = 1
               GtimerWait(5)
               EPS(1) = 1
               GtimerWait(5)
               EPS(5) = 1
               GtimerWait(5)
               EPS(6) = 1
               GtimerWait(5)
         End Select

      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "PrepareForFire")
      End Try

   End Sub

   Public Sub FirePulse(ByVal Iter As Integer)
      Dim ulen As Integer
      Dim Numit As Integer

      Try
         If NewPulseModule Then
            ' Parsed once before the loop. A non-numeric field raises, and no pulse is fired.
            ulen = Integer.Parse(PulseModEE.EEGetField(PMNEWEEFLDS.BRDTC))
         Else
            ulen = Integer.Parse(PulseModEE.EEGetField(PMOLDEEFLDS.BRDTC))
         End If

         ' The loop also yields every iteration, so the UI stays live during long trains. Iter of
         ' 0 or less fires nothing.
         Application.DoEvents()

         'Fires a pulse.
         For Numit = 1 To Iter
            Application.DoEvents()
            Select Case PulseModuleType
               Case "HBM", "MM"
                  'These are older oscilloscope modules
                  EPS(6) = 1
                  GtimerWait(5)
                  EPS(6) = 0
                  GtimerWait(5)
                  'Wait for the length of the pulse
                  GtimerWait(ulen)

               ' Unlike the other types, DCDM holds bit 6 low for the pulse length and then
               ' restores it high. PrepareForQST left it high.
               Case "EPS-DCDM"
                  'This is an DCDM Board
                  'Determine whether this is CDM or DCDM Board
                  If Asc(Left(PulseModEE.EEGetReadField(PMNEWEEFLDS.BRDREV), 1)) >= Asc("C") Then
                     EPS(6) = 0
                     GtimerWait(5)
                     'Wait for the length of the pulse
                     GtimerWait(ulen)
                     EPS(6) = 1
                     GtimerWait(5)
                  Else
                     'This is an elder CDM Board
                     EPS(7) = 1
                     GtimerWait(5)
                     EPS(7) = 0
                     GtimerWait(5)
                     'Wait for the length of the pulse
                     GtimerWait(ulen)
                  End If
               Case "EPS-HBM", "EPS-MM"
                  'These are newer semi-ratiometric pulse modules
                  EPS(7) = 1
                  GtimerWait(5)
                  EPS(7) = 0
                  'Wait for the length of the pulse
                  GtimerWait(ulen)
            End Select
         Next Numit

      Catch ex As Exception
         ExceptionHandler(ex, ErrModID, "FirePulse")
      End Try

   End Sub

   ''' <summary>
   ''' Only the setting is saved. Control bits stay as last written.
   ''' </summary>
   Public Sub Terminate()
      'Don't send a zero on shut-down, that way leaves the device where it is on program exit.
      StoreParameters()
   End Sub

   ''' <summary>
   ''' Returns the stored offset for EPS-DCDM and 0 for every other type, since Holdover stays 0
   ''' outside that case.
   ''' </summary>
   Public Function ResOffset() As Single
      Dim RSSCDM As Single
      Dim Holdover As Single

      'Returns the resistance offset in ohms for that module
      Select Case PulseModuleType
         Case "EPS-DCDM" 'This is an DCDM Board
            RSSCDM = 12 'This is the nominal resistance from SS to CDM for DCDM Boards.
            Holdover = CSng(PulseModEE.EEGetField(PMNEWEEFLDS.resoffs))
      End Select

      If Holdover <> 0 Or Asc(Left(PulseModEE.EEGetReadField(PMNEWEEFLDS.BRDREV), 1)) >= Asc("C") Then
         ResOffset = Holdover
      Else
         ResOffset = 0
      End If

   End Function

   ''' <summary>
   ''' Only EPS-HBM and EPS-MM are corrected. Every other type, and a target of exactly 0, returns
   ''' the input unchanged.
   ''' </summary>
   Public Function AdjustedVoltage(ByVal RawTarget As Single) As Single
      Dim Slope As Single = 1
      Dim Offset As Single = 0

      'Given a voltage this function returns an adjusted voltage based on the calibration
      Select Case PulseModuleType

         Case "EPS-DCDM" 'This is an DCDM Board

         Case "HBM", "MM" 'These are older oscilloscope modules

         Case "EPS-HBM", "EPS-MM" 'These are newer semi-ratiometric modules
            Select Case True
               ' 15 and -15 belong to the high ranges.
               Case (RawTarget > 0 And RawTarget < 15)
                  Slope = Single.Parse(PulseModEE.EEGetField(PMNEWEEFLDS.LowPosSlp))
                  Offset = Single.Parse(PulseModEE.EEGetField(PMNEWEEFLDS.LowPosOffs))
               Case (RawTarget >= 15)
                  Slope = Single.Parse(PulseModEE.EEGetField(PMNEWEEFLDS.HighPosSlp))
                  Offset = Single.Parse(PulseModEE.EEGetField(PMNEWEEFLDS.HighPosOffs))
               Case (RawTarget < 0 And RawTarget > -15)
                  Slope = Single.Parse(PulseModEE.EEGetField(PMNEWEEFLDS.LowNegSlp))
                  Offset = Single.Parse(PulseModEE.EEGetField(PMNEWEEFLDS.LowNegOffs))
               Case (RawTarget <= -15)
                  Slope = Single.Parse(PulseModEE.EEGetField(PMNEWEEFLDS.HighNegSlp))
                  Offset = Single.Parse(PulseModEE.EEGetField(PMNEWEEFLDS.HighNegOffs))
            End Select
      End Select

      ' Example: slope 1.02, offset 0.5 and raw 102 give 102 / 1.02 - 0.5 = 99.5. A stored slope
      ' of 0 gives an infinite result rather than an exception.
      AdjustedVoltage = RawTarget / Slope - Offset

   End Function

End Class
