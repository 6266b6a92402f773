' Declares the state of the main Windows Forms window as fields, with no behaviour of its own. It
' holds device register addresses, parts of a file name, trigger and memory settings, histogram
' parameters, and matrices for a PDL measurement with an external polarization scrambler. The log
' strings, the memory exponent, the histogram values and the result matrices are Public, so they
' can be read from outside the form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '#################### define variables ####################

    Private DummyInt As Integer
    Private DummyInt2 As Integer
    Public USBLogString As String

    'device communication parameters
    ' *** Device Parameters Update 2015-03-20 ***
    Private TimestampStart As DateTime
    Private System_Filename_Headerlength As Integer
    Private System_Filename_Rumpf As String
    Private System_Filename_Path As String
    Private System_Filename_File As String
    Private System_Filename_Ext As String
    Private System_Filename_Subpath As String
    Private Const BNCDelayOffset As Byte = 13
    'Sensitive mode
    Private Const PersistenceMode As Boolean = False
    Private LOGFILE_NAME As String
    ''' <summary>
    ''' Stays Nothing until a thread object is assigned, so any use before that fails with
    ''' NullReferenceException.
    ''' </summary>
    Private MeasObjectSize_Thread As System.Threading.Thread
    ''' <summary>
    ''' Point is a structure, so these fields start at (0,0) and PoincRadius starts at 0 until they
    ''' are set.
    ''' </summary>
    Private PoincObjectStart As Point
    Private PoincObjectEnd As Point
    Private PoincRadius As Integer
    Private PoincOffset As Point

    'Sphere
    Private GUI_TriggerInRads As Double ' Trigger treshold in radians instead of static Stokes values

    'memory settings
    Private FileData1PowerDOP As Byte

    Public GUI_Memory_Exponent As Integer
    ''' <summary>
    ''' Uses the same radian unit as GUI_TriggerInRads, not static Stokes values.
    ''' </summary>
    Private GUI_Trigger_Threshold As Double   'trigger in radiants
    Private PM_CurBlock As Integer
    Private PM_CurBlock_True As Integer
    Private PM_CurBlock_Rounds As Integer

    Public LogString As String
    Private InfoString As String
    Private FreqString As String

    'Registers
    Private Const RegATE As Integer = 513
    ''' <summary>
    ''' Each constant is a fixed device register address, so changing one redirects every read or
    ''' write made through that name.
    ''' </summary>
    Private Const RegCurrentPowerInuW As Integer = 522
    Private Const RegPowTransFact As Integer = 595
    Private Const RegPowTriggerRef As Integer = 597
    Private Const RegPowTriggerThres As Integer = 596
    Private Const RegCurrentSOP_S1 As Integer = 537
    Private Const RegOptFrequency As Integer = 581
    Private Const RegPowerLeftShift As Integer = 586
    Private Const RegNormierung As Integer = 558
    ''' <summary>
    ''' This is the only Public register here, and it has the same address as RegSDRAMActive, so
    ''' both names reach one register.
    ''' </summary>
    Public Const RegSDRAMTrigger As Integer = 584
    Private Const RegSdramPowerDop As Integer = 587
    Private Const RegSDRAMActive As Integer = 584
    Private Const RegMemoryExponent As Integer = 585
    Private Const RegGateTrigIntExt As Integer = 604

    ''' <summary>
    ''' Addresses 598 to 603 cover the trigger reference, signal and threshold registers and are
    ''' listed in no strict order.
    ''' </summary>
    Private Const RegTriggerRefSopDelayed As Integer = 598
    Private Const RegTriggerRefSOP_S1 As Integer = 599
    Private Const RegTriggerSignal As Integer = 602
    Private Const RegTriggerThreshold As Integer = 603
    Private Const RegSetBlock As Integer = 591
    Private Const RegCurBlock As Integer = 590
    Private Const RegAddrInBlock As Integer = 592
    Private Const RegModuleType As Integer = 656
    Private Const RegModuleSerial As Integer = 645
    Private Const RegFirmWare As Integer = 640
    Private Const RegMaxPower As Integer = 646
    Private Const RegExtPowRef As Integer = 550
    Private Const RegUseExtCal As Integer = 577
    Private Const RegUserCalM As Integer = 560
    Private Const RegUserCalFP As Integer = 576

    Private Const RegSDRAMUnderSample As Integer = 607
    ''' <summary>
    ''' The HDMI registers take the consecutive addresses 716 to 719, with the enable register last.
    ''' </summary>
    Private Const RegHDMIEn As Integer = 719
    Private Const RegHDMIPxRow As Integer = 716
    Private Const RegHDMIPxClmn As Integer = 717
    Private Const RegHDMIPxData As Integer = 718

    ' *** Device Parameters Update 2015-03-20 ***
    Private Const RegMinExtrFreq As Integer = 579

    'histogram
    Public HistTau As Integer
    Public HistClkdiv As Integer
    Public HistVexp As Integer

    'power histogram
    Public PowHistTau As Integer
    Public PowHistClkdiv As Integer
    Public PowHistSr As Integer
    Public PowHistSel As Integer

    'oscilloscope

    'speed table

    'polarization scan

    'PDL External polarization scrambler
    Private MinIntDac As Double
    ''' <summary>
    ''' These DAC bounds are Doubles, so they default to 0.0 until assigned.
    ''' </summary>
    Private MaxIntDac As Double
    Private CurIntDac As Double
    Private MinIntDacRef As Double
    Private MaxIntDacRef As Double
    ''' <summary>
    ''' These matrix fields start as Nothing, and any element access before a matrix is assigned
    ''' throws.
    ''' </summary>
    Private mSin_soll As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
    Private mSMess As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
    Private mSMess_orig As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
    Private mSoutRef As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
    Private mVolt As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
    ''' <summary>
    ''' Along with mDUTvsREF and PDL_dB, this matrix is Public, so callers outside the form can read
    ''' the results.
    ''' </summary>
    Public mMueller As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
    Public mDUTvsREF As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
    Public PDL_dB As Double

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

End Class
