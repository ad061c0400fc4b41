Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Declares no members, so it adds no settings or behaviour.
    ''' </summary>
    Public Class SettingsBLL
    End Class
End Namespace
