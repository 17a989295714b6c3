Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports Microsoft.WindowsMobile.PocketOutlook


Partial Public Class SettingsScheduler
    Inherits System.Windows.Forms.Form

End Class
