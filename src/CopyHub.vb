' Holds a hub's projection, diameter, chamfer and mounting bushing side as plain settable values,
' with an emptiness flag that none of the other setters touch.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports GearTraxSE.HubBore
'BLOCK:  CHub *************************************************************
Public Class CopyHub
#Region "Private Members for Class GearTraxSE.CopyHub"
  Private m_dblProjection As Double
  Private m_dblHubDiameter As Double
  Private m_dblChamfer As Double
  ''' <summary>
  ''' Starts True, and assigning the dimensions does not clear it, so a caller that fills this
  ''' object must set IsEmpty to False itself.
  ''' </summary>
  Private m_blnIsEmpty As Boolean = True
  Private m_BushingSide As HubBore.BushingSide
#End Region
#Region "Property Declaration for Class GearTraxSE.CopyHub"
Public Property IsEmpty As Boolean
  Get
    Return m_blnIsEmpty
  End Get
  Set(value As Boolean)
    m_blnIsEmpty = value
  End Set
End Property
  ''' <summary>
  ''' None of the setters check their value, so zero, negative or NaN values are stored as given.
  ''' </summary>
  Public Property dblProjection As Double
    Get
      Return m_dblProjection
    End Get
    Set(ByVal value As Double)
      m_dblProjection = value
    End Set
  End Property
  Public Property dblHubDiameter As Double
    Get
      Return m_dblHubDiameter
    End Get
    Set(ByVal value As Double)
      m_dblHubDiameter = value
    End Set
  End Property
  Public Property dblChamfer As Double
    Get
      Return m_dblChamfer
    End Get
    Set(ByVal value As Double)
      m_dblChamfer = value
    End Set
  End Property
  ''' <summary>
  ''' Property browsers such as PropertyGrid list this under "z Hub Data"; the other properties
  ''' carry no category.
  ''' </summary>
  <Category("z Hub Data")>
  Public Property Mounting_Bushing_Side As HubBore.BushingSide
    Get
      Return m_BushingSide
    End Get
    Set(value As HubBore.BushingSide)
      m_BushingSide = value
    End Set
  End Property
#End Region
End Class
'ENDBLOCK  CHub ***********************************************************
