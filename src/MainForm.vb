Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        ' Runs before InitializeComponent, so every control field declared below is still Nothing
        ' while it executes.
        TestTranslation()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Contained components are released only on an explicit Dispose call, when disposing is
        ' True, not during finalization.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed in both cases, after the form's own components.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBoxScanChain As System.Windows.Forms.TextBox
    Friend WithEvents ButtonScan As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents GroupBoxScanChain As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelDeviceName As System.Windows.Forms.Label
    Friend WithEvents ButtonReset As System.Windows.Forms.Button
    Friend WithEvents GroupBoxTarget As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxDongle As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonOpen As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ButtonTRSTn As System.Windows.Forms.Button
#End Region

    Private Opened As Boolean = False
    ''' <summary>
    ''' With no explicit value, this field starts as Idle, because Idle is the enum's first member
    ''' and so equals zero.
    ''' </summary>
    Private Operation As operations
    Private Enum operations
        Idle
        WriteFlash
        SaveFlash
        VerifyFlash
    End Enum
    ''' <summary>
    ''' Like Opened, this starts False when the form is created.
    ''' </summary>
    Private AbortBar As Boolean = False

End Class
