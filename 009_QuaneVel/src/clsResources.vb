' Chooses branding by ExclusiveAddinId: an icon, a splash image and a colour. One specific GUID
' selects the DC icon and splash and a light blue colour. Any other value gives the default icon
' and splash with black.
Imports System.ComponentModel
Imports System.Drawing

Namespace QuaneVel
Public Class clsResources

    Public Shared ReadOnly Property QuaneVelIcon As Icon
        Get
            ' An exact, case-sensitive string comparison including the braces; it is evaluated
            ' again on every read of each property.
            If ExclusiveAddinId = "{5F25B385-9066-4CEA-869C-7ED38A22EF80}" Then
                Return My.Resources.QUANEVELDC
            Else
                Return My.Resources.QUANEVEL
            End If
        End Get

    End Property

    Public Shared ReadOnly Property QuaneVelSplash As Image
        Get
            If ExclusiveAddinId = "{5F25B385-9066-4CEA-869C-7ED38A22EF80}" Then
                Return My.Resources.QuaneVelSplashDC
            Else
                Return My.Resources.QuaneVelSplash
            End If
        End Get
    End Property
    Public Shared ReadOnly Property QuaneVelSupportedByColor As Color
        Get
            If ExclusiveAddinId = "{5F25B385-9066-4CEA-869C-7ED38A22EF80}" Then
                ' Opaque RGB 106, 175, 222, a light blue.
                Return Color.FromArgb(106, 175, 222)
            Else
                Return Color.Black
            End If
        End Get

    End Property


End Class
End Namespace
