Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        ' MyBase.New must be the first statement, so the base Form is fully constructed before
        ' TestTranslation or InitializeComponent run.
        MyBase.New()

        ' This runs before InitializeComponent, so every control field declared below is still
        ' Nothing at this point. Any control touched from inside this call raises a null reference
        ' error. Moving the call below InitializeComponent changes what it can see.
        TestTranslation()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when Dispose is called explicitly. On the finalizer
        ' path disposing is False, and the objects in components may already have been finalized,
        ' so they are not touched then.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the window handle and the base form's own resources
        ' are released whether or not disposing is True.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, assigning a new control to one detaches every
    ''' Handles-bound handler from the old instance and attaches it to the new one. Assigning
    ''' Nothing leaves those handlers attached to no control.
    ''' </summary>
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

    ''' <summary>
    ''' The form starts with no adapter connection recorded as open. Opened stays False until code
    ''' elsewhere sets it.
    ''' </summary>
    Private Opened As Boolean = False
    ''' <summary>
    ''' This holds the default value of its type until code elsewhere assigns it, so a check made
    ''' before the first assignment sees that default.
    ''' </summary>
    Private Operation As operations
    Private Enum operations
        Idle
        WriteFlash
        SaveFlash
        VerifyFlash
    End Enum
    ''' <summary>
    ''' This starts False, so no operation counts as aborted before one has been started.
    ''' </summary>
    Private AbortBar As Boolean = False

End Class
