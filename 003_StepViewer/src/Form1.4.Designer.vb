Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents RibbonLabel3 As System.Windows.Forms.RibbonLabel
    Friend WithEvents RibbonPanel10 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonLabel33 As System.Windows.Forms.RibbonLabel
    Friend WithEvents RibbonButton26 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonSeparator3 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonSeparator4 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonSeparator10 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonOrbMenuItem1 As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RenderPanel As System.Windows.Forms.Panel
    Friend WithEvents RibbonLabel1 As System.Windows.Forms.RibbonLabel
    Friend WithEvents AboutOrbMenuItem As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonLabel35 As System.Windows.Forms.RibbonLabel
End Class
