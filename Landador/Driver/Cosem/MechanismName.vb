' Specializes the object identifier for authentication mechanisms. It either maps an
' AuthenticationType onto the matching identifier value or decodes one from bytes through the base
' parser.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports Landador.Utils

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents MechanismName known as OBJECT IDENTIFIER type.
  ''' </summary>
  Friend Class MechanismName
    Inherits BerObjectIdentifier

#Region " Methods "

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Initializes instance of MechanismName, with MechanismName value according to
    ''' authentication type provided.
    ''' </summary>
    Public Sub New(ByVal authenticationType As AuthenticationType)
      ' The base default of LN is set first. Any AuthenticationType not listed below, including
      ' the Case Else, leaves mValue at LN.
      Me.New()
      Select Case authenticationType
        Case AuthenticationType.NO_SECURITY
          Me.mValue = ObjectIdentifierValue.NO_SECURITY
          Exit Select
        Case AuthenticationType.LOW_SECURITY
          Me.mValue = ObjectIdentifierValue.LOW_SECURITY
          Exit Select
        Case AuthenticationType.HIGH_SECURITY
          Me.mValue = ObjectIdentifierValue.HIGH_SECURITY
          Exit Select
        Case AuthenticationType.HIGH_SECURITY_MD5
          Me.mValue = ObjectIdentifierValue.HIGH_SECURITY_MD5
          Exit Select
        Case AuthenticationType.HIGH_SECURITY_SHA1
          Me.mValue = ObjectIdentifierValue.HIGH_SECURITY_SHA1
          Exit Select
        Case AuthenticationType.HIGH_SECURITY_GMAC
          Me.mValue = ObjectIdentifierValue.HIGH_SECURITY_GMAC
          Exit Select
        Case Else
      End Select
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      ' A temporary BerObjectIdentifier parses the shared list and consumes its bytes; only its
      ' Value is copied into this instance.
      mValue = (New BerObjectIdentifier(bytes)).Value
    End Sub

#End Region ' Methods

  End Class

End Namespace
