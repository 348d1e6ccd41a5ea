Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region " D2xx Device Control Code "

    ' ==============================================================================================
    '       D2xx JTAG Device Control Code 
    ' ==============================================================================================
#Region " JTAG Device Control Code "

#End Region ' JTAG Device Control Code

#End Region ' D2xx Device Control Code

End Class
