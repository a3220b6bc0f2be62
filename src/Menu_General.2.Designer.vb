Partial Class Menu_General
    Inherits System.Windows.Forms.Form

    Friend WithEvents uploadbutontot As System.Windows.Forms.Button
    Friend WithEvents editerase2 As System.Windows.Forms.Button
    Friend WithEvents MSComm2 As AxMSCommLib.AxMSComm
    Friend WithEvents fleche3 As System.Windows.Forms.PictureBox
End Class
