' Defines the template for the "Exchanger" data group by wrapping a generic IDataGroupTemplate and
' forwarding every interface member to it. Its constructor names the group and adds four child
' group references: Shell, TubeBundle, FrontHead and RearHead. Each reference has AutoMakeCount,
' LowCountLimit and HighCountLimit all set to 1.
Option Explicit On

Imports DrabeVo.ExchangerPackage

Public Class ExchangerTempl
  Implements _IDataGroupTemplate


  ''' <summary>
  ''' This name becomes the template's key in ExchangerPackage, and it is the string that
  ''' CreateDataGroup matches to return an Exchanger object.
  ''' </summary>
  Private Const sName = "Exchanger"

  Private m_intGrp As IDataGroupTemplate


  Private Sub Class_Initialize_Renamed()

    ' The inner template must exist before GroupName or any reference is set on it, since every
    ' later line writes into it.
    m_intGrp = New IDataGroupTemplate

    m_intGrp.GroupName = sName

    ' ********* ShellTempl
    Dim NewRef As IGroupRef
    ' Each reference is keyed by the same string as its GroupName, and each of the four names is a
    ' template registered by ExchangerPackage.
    NewRef = New IGroupRef
    NewRef.GroupName = "Shell"
    NewRef.AutoMakeCount = 1
    NewRef.LowCountLimit = 1
    NewRef.HighCountLimit = 1
    m_intGrp.AddGroupRef(NewRef, "Shell")

    ' ********* TubeBundleTempl
    NewRef = New IGroupRef
    NewRef.GroupName = "TubeBundle"
    NewRef.AutoMakeCount = 1
    NewRef.LowCountLimit = 1
    NewRef.HighCountLimit = 1
    m_intGrp.AddGroupRef(NewRef, "TubeBundle")

    ' ********* FrontHeadTempl
    NewRef = New IGroupRef
    NewRef.GroupName = "FrontHead"
    NewRef.AutoMakeCount = 1
    NewRef.LowCountLimit = 1
    NewRef.HighCountLimit = 1
    m_intGrp.AddGroupRef(NewRef, "FrontHead")

    ' ********* RearHeadTempl
    NewRef = New IGroupRef
    NewRef.GroupName = "RearHead"
    NewRef.AutoMakeCount = 1
    NewRef.LowCountLimit = 1
    NewRef.HighCountLimit = 1
    m_intGrp.AddGroupRef(NewRef, "RearHead")

  End Sub


  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed
  End Sub


  '+++VBPE-IGNORE-LINE
  Public Function AddGroupRef(intRef As IGroupRef, Optional sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
    AddGroupRef = m_intGrp.AddGroupRef(intRef,sKey)
  End Function
  '---VBPE-IGNORE-LINE

  '+++VBPE-IGNORE-LINE
  Public Function AddItem(intItem As IDataItemDef, Optional sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
    AddItem = m_intGrp.AddItem(intItem,sKey)
  End Function
  '---VBPE-IGNORE-LINE

  '+++VBPE-IGNORE-LINE
  Public Property GroupName as String Implements _IDataGroupTemplate.GroupName
    Get
        GroupName = m_intGrp.GroupName
    End Get
    Set(Value As String)
        m_intGrp.GroupName = Value
    End Set
  End Property
  '---VBPE-IGNORE-LINE

  '+++VBPE-IGNORE-LINE
  Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
    Get
      GroupRefCount = m_intGrp.GroupRefCount
    End Get
  End Property
  '---VBPE-IGNORE-LINE

  '+++VBPE-IGNORE-LINE
  Public ReadOnly Property GroupRefs(Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
    Get
      GroupRefs = m_intGrp.GroupRefs(Index)
    End Get
  End Property
  '---VBPE-IGNORE-LINE

  '+++VBPE-IGNORE-LINE
  Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
    Get
      ItemCount = m_intGrp.ItemCount
    End Get
  End Property
  '---VBPE-IGNORE-LINE

  '+++VBPE-IGNORE-LINE
  Public ReadOnly Property Item(Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
    Get
      Item = m_intGrp.Item(Index)
    End Get
  End Property
  '---VBPE-IGNORE-LINE

  Public Property ParentPackage As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
    Get
      ParentPackage = m_intGrp.ParentPackage
    End Get

    Set(Value As _ITemplatePackage)
      ' ExchangerPackage sets this to itself when it registers the template.
      m_intGrp.ParentPackage = Value
    End Set
  End Property

  ''' <summary>
  ''' Private but bound to the interface, so only an _IDataGroupTemplate reference can call it; it
  ''' forwards to the inner template.
  ''' </summary>
  Private Sub Free() Implements _IDataGroupTemplate.Free
    m_intGrp.Free
  End Sub

End Class
