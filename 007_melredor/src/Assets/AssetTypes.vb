Imports melredor.DD.Assets

Namespace Assets
    ''' <summary>
    ''' Empty subclasses make the DD.Assets types available under melredor.Assets without adding
    ''' members.
    ''' </summary>
    Public Class Assetreg :Inherits DD.Assets.Assetreg
    End Class
    Public Class Assetcategory :Inherits DD.Assets.Assetcategory
    End Class
    Public Class Assetdepreciation :Inherits DD.Assets.Assetdepreciation
    End Class
    Public Class Assetlocation :Inherits DD.Assets.Assetlocation
    End Class
    Public Class Assetmaintenance :Inherits DD.Assets.Assetmaintenance
    End Class
End Namespace
