''' <summary>
''' Presents a source IDataGroups set as a baffle support plate collection, and every member
''' forwards to the set held in m_objSrcSet. That set is supplied only through the write-only
''' SourceGroupSet property. It must be assigned before any other member is used, since none of them
''' creates or checks it.
''' </summary>
Public Class BaffleSupportPlates

   Implements _BaffleSupportPlates
   Implements _IDGSSpecialisation
   Implements _IDataGroups

   Dim m_objSrcSet As IDataGroups

   ''' <summary>
   ''' Returns the source set's item typed as _BaffleSupportPlate, so the stored group must
   ''' implement that interface for the conversion to succeed.
   ''' </summary>
   Private ReadOnly Property PlateItem(ByVal vntIndexKey As Object) As _BaffleSupportPlate Implements _BaffleSupportPlates.Item
      Get
         PlateItem = m_objSrcSet.Item(vntIndexKey)
      End Get
   End Property

   Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
      Get
         Count = m_objSrcSet.Count

      End Get
   End Property

   Public ReadOnly Property Items() As Microsoft.VisualBasic.Collection Implements _IDataGroups.Items
      Get
         Items = m_objSrcSet.Items

      End Get
   End Property

   Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
      Get
         ' Indexes the Collection returned by Items rather than calling the source set's Item.
         Item = Items(vntIndexKey)

      End Get
   End Property

   ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
      Get
         UniqueIndex = m_objSrcSet.UniqueIndex
      End Get
   End Property

   ''' <summary>
   ''' Write-only, so the source set cannot be read back through this wrapper.
   ''' </summary>
   WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
      Set(ByVal Value As IDataGroups)
         m_objSrcSet = Value

      End Set
   End Property

   Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
      Add = m_objSrcSet.Add(objNewMember)

   End Function

   Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
      Exists = m_objSrcSet.Exists(sKey)

   End Function

   Public Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
      m_objSrcSet.Remove(vntIndexKey)

   End Sub

End Class
