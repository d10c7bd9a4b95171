Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls.MasterSlide
Imports NordeDor.UI.frmPANELIZER
Imports NordeDor.Common.Properties
Imports NordeDor.Controls
Imports NordeDor.Common
Imports DevComponents.DotNetBar
Imports System.Windows.Forms.Integration
Imports NordeDor.Audio

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

End Class
