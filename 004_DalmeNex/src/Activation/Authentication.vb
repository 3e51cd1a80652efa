' Holds a username, an account Guid and a password as a serializable XML data class. Each setter
' stores its value and then raises PropertyChanged, so a bound listener sees the new value once
' the event fires.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.IO.Path
Imports System.Diagnostics
Imports System.Web.HttpPostedFile
Imports System.ComponentModel
Imports System.Xml.Serialization


Namespace Activation
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230")>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.SerializableAttribute()>
    Public Class Authentication
        Implements System.ComponentModel.INotifyPropertyChanged

        Private usernameField As String

        ''' <summary>
        ''' Holds Guid.Empty until AccountId is assigned.
        ''' </summary>
        Private accountIdField As System.Guid

        Private passwordField As String

        ''' <summary>
        ''' The Order values fix the element sequence in serialized XML as Username, then AccountId,
        ''' then Password.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Username() As String
            Get
                Return Me.usernameField
            End Get
            Set(ByVal value As String)
                Me.usernameField = value
                ' The event fires on every assignment, even when the new value equals the old one.
                Me.RaisePropertyChanged("Username")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property AccountId() As System.Guid
            Get
                Return Me.accountIdField
            End Get
            Set(ByVal value As System.Guid)
                Me.accountIdField = value
                Me.RaisePropertyChanged("AccountId")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set(ByVal value As String)
                Me.passwordField = value
                Me.RaisePropertyChanged("Password")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The name is passed as a plain string, so it must match the property's name exactly for
        ''' listeners that filter on it. RaiseEvent does nothing when no handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
