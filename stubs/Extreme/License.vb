' Stand-in for the licence switch of the Extreme Optimization numerics library: a plain setting, no check.
Namespace Extreme
    Public NotInheritable Class License
        Public Shared Property AllowDesignTimeLicenseAtRuntime As Boolean
    End Class
End Namespace
