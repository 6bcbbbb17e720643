Imports XpressEntry
Imports System.Drawing.Printing
Imports AForge
Imports AForge.Video
Imports AForge.Video.DirectShow
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Net.Mail
Imports System.ServiceModel
Imports System.Security.Cryptography.X509Certificates


Partial Public Class frmEnroll
    Inherits DockContent
    Implements IUserDockInterface

#Region "CALLBACK"

#End Region

#Region "Declarations - Contols"

    'Controls at the Designer View

#End Region

End Class
