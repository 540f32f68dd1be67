' Stand-in for the Office Ribbon control (classes System.Windows.Forms.Ribbon*).
