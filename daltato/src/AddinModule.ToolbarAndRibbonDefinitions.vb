Imports AddinExpress.MSO

Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

#Region " Toolbar and Ribbon Definitions"

#End Region

End Class
