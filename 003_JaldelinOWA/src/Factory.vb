' Supplies the OWA account type to the host: a display name and an icon from resources, a fixed
' internal identifier, and new Account, Message, UserCredentials and AccountSettings objects.
Imports Jaldelin
Imports System.Web
Imports System.Runtime.Serialization.Json

Public Class Factory
    Implements IFactory

#Region "Properties"
    Public ReadOnly Property AccountTypeName As String Implements IFactory.AccountTypeName
        Get
            Return My.Resources.OWAMail
        End Get
    End Property

    ''' <summary>
    ''' A fixed key, unlike AccountTypeName, which is read from resources.
    ''' </summary>
    Public ReadOnly Property InternalName As String Implements IFactory.InternalName
        Get
            Return "OWA"
        End Get
    End Property

    Public ReadOnly Property DefaultIcon As System.Drawing.Bitmap Implements IFactory.DefaultIcon
        Get
            Return My.Resources.OWAIcon
        End Get
    End Property
#End Region
#Region "Methods"

    ''' <summary>
    ''' Each call returns a new instance, so callers never share one.
    ''' </summary>
    Public Function GetAccountClass() As IAccount Implements IFactory.GetAccountClass
        Return New Account
    End Function


    Public Function GetMessageClass() As IMessage Implements IFactory.GetMessageClass
        Return New Message
    End Function

    Public Function GetUserCredentialsClass() As IUserCredentials Implements IFactory.GetUserCredentialsClass
        Return New UserCredentials
    End Function

    Public Function GetSettingsFormClass() As ISettingsForm Implements IFactory.GetSettingsFormClass
        Return New AccountSettings
    End Function
#End Region
End Class
