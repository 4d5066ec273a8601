using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Autodesk.Revit.Exceptions;
using Autodesk.Revit.Proxy.Exceptions;
using Autodesk.Revit.Proxy.DB;

namespace Autodesk.Revit.Proxy.DB
{
  internal unsafe class MEPSizeProxy : IDisposable
  {
    protected RbsSize* m_pOwnedObject;

    internal MEPSizeProxy(RbsSize* @object)
    {
      m_pOwnedObject = @object;
      if( @object == null )
      {
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\gensrc\\APIRbsSizeProxy.cpp", 23, "Autodesk::Revit::Proxy::DB::MEPSizeProxy::MEPSizeProxy"), "object");
      }
    }

    internal MEPSizeProxy(double nominalDiameter, double innerDiameter, double outerDiameter, [MarshalAs(UnmanagedType.U1)] bool usedInSizeLists, [MarshalAs(UnmanagedType.U1)] bool usedInSizing)
    {
      m_pOwnedObject = Module1.createRbsSize(nominalDiameter, innerDiameter, outerDiameter, usedInSizeLists, usedInSizing);
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      RbsSize* ownedObject = m_pOwnedObject;
      if( ownedObject != null )
      {
        if( disposing )
        {
          RbsSize* pOwnedObjectLocal2 = ownedObject;
          Module1.destroyRbsSize(pOwnedObjectLocal2);
          Module1.freeRbsSize((void*)pOwnedObjectLocal2);
        }
        else if ( Module1.getGlobalHospice() != null )
        {
          DiscardedObjectsHospice* pDiscardedObjectsHospiceLocal3 = Module1.getDiscardedObjectsHospice(Module1.getGlobalHospice());
          ownedObject = m_pOwnedObject;
          Module1.discardObject(pDiscardedObjectsHospiceLocal3, ownedObject);
        }
        else if ( Module1.getIsAllowedToDeleteOwnedUnmanagedObjects() )
        {
          ownedObject = m_pOwnedObject;
          RbsSize* nativeObjectLocal4 = ownedObject;
          if( nativeObjectLocal4 != null )
          {
            Module1.destroyRbsSize(nativeObjectLocal4);
            Module1.freeRbsSize((void*)nativeObjectLocal4);
          }
        }
        m_pOwnedObject = null;
      }
    }

    protected RbsSize* getNativeObject()
    {
      return m_pOwnedObject;
    }

    internal RbsSize* getNativeObjectAsRbsSize()
    {
      return m_pOwnedObject;
    }

    [HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        ReleaseUnmanagedResources(true);
      }
      else
      {
        ReleaseUnmanagedResources(false);
      }
    }

    /// <summary>
    /// Dispose
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      System.GC.SuppressFinalize(this);
    }
  }
}

namespace Autodesk.Revit.Proxy.DB.Electrical
{
  internal unsafe class CableTrayTypeProxy : MEPCurveTypeProxy
  {
    internal CableTrayTypeProxy(CableTrayType* @object, [MarshalAs(UnmanagedType.U1)] bool owned)
        : base((AbsCurveType*)@object, owned)
    {
    }

    internal CableTrayTypeProxy(CableTrayType* @object)
        : base((AbsCurveType*)@object)
    {
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      return;
    }

    /// <summary>
    /// Dispose
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          DisposeManaged();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        try
        {
          DisposeUnmanaged();
        }
        finally
        {
          base.Dispose(false);
        }
      }
    }
  }

  internal unsafe class ElectricalSettingProxy : ElementProxy
  {
    internal ElectricalSettingProxy(ElectricalSetting* @object, [MarshalAs(UnmanagedType.U1)] bool owned)
        : base((Element*)@object, owned)
    {
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      return;
    }

    /// <summary>
    /// Dispose
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          DisposeManaged();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        try
        {
          DisposeUnmanaged();
        }
        finally
        {
          base.Dispose(false);
        }
      }
    }
  }

  internal unsafe class CircuitNamingSchemeProxy : ElementProxy
  {
    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      return;
    }

    /// <summary>
    /// Dispose
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          DisposeManaged();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        try
        {
          DisposeUnmanaged();
        }
        finally
        {
          base.Dispose(false);
        }
      }
    }
  }

  internal unsafe class CircuitNamingSchemeSettingsProxy : ElementProxy
  {
    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      return;
    }

    /// <summary>
    /// Dispose
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          DisposeManaged();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        try
        {
          DisposeUnmanaged();
        }
        finally
        {
          base.Dispose(false);
        }
      }
    }
  }

  internal unsafe class ConduitProxy : CableTrayConduitBaseProxy
  {
    internal ConduitProxy(Conduit* @object, [MarshalAs(UnmanagedType.U1)] bool owned)
        : base((CableTrayConduitBase*)@object, owned)
    {
    }

    internal ConduitProxy(Conduit* @object)
        : base((CableTrayConduitBase*)@object)
    {
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      return;
    }

    /// <summary>
    /// Dispose
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          DisposeManaged();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        try
        {
          DisposeUnmanaged();
        }
        finally
        {
          base.Dispose(false);
        }
      }
    }
  }

  internal unsafe class ConduitRunProxy : CableTrayConduitRunBaseProxy
  {
    internal ConduitRunProxy(ConduitRun* @object, [MarshalAs(UnmanagedType.U1)] bool owned)
        : base((CableTrayConduitRunBase*)@object, owned)
    {
    }

    internal ConduitRunProxy(ConduitRun* @object)
        : base((CableTrayConduitRunBase*)@object)
    {
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      return;
    }

    /// <summary>
    /// Dispose
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          DisposeManaged();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        try
        {
          DisposeUnmanaged();
        }
        finally
        {
          base.Dispose(false);
        }
      }
    }
  }

  internal unsafe class ConduitSettingsProxy : ElementProxy
  {
    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      return;
    }

    /// <summary>
    /// Dispose
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          DisposeManaged();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        try
        {
          DisposeUnmanaged();
        }
        finally
        {
          base.Dispose(false);
        }
      }
    }
  }

  internal unsafe class ConduitSizeProxy : IDisposable
  {
    protected ConduitSize* m_pOwnedObject;

    internal ConduitSizeProxy(ConduitSize* @object)
    {
      m_pOwnedObject = @object;
      if( @object == null )
      {
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\gensrc\\APIConduitSizesProxy.cpp", 26, "Autodesk::Revit::Proxy::DB::Electrical::ConduitSizeProxy::ConduitSizeProxy"), "object");
      }
    }

    internal ConduitSizeProxy(double nominalDiameter, double innerDiameter, double outerDiameter, double bendRadius, [MarshalAs(UnmanagedType.U1)] bool usedInSizeLists, [MarshalAs(UnmanagedType.U1)] bool usedInSizing)
    {
      m_pOwnedObject = Module1.createConduitSize(nominalDiameter, innerDiameter, outerDiameter, bendRadius, usedInSizeLists, usedInSizing);
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      ConduitSize* ownedObject = m_pOwnedObject;
      if( ownedObject != null )
      {
        if( disposing )
        {
          ConduitSize* pOwnedObjectLocal4 = ownedObject;
          Module1.destroyConduitSize(pOwnedObjectLocal4);
          Module1.freeConduitSize((void*)pOwnedObjectLocal4);
        }
        else if ( Module1.getGlobalHospice() != null )
        {
          DiscardedObjectsHospice* pDiscardedObjectsHospiceLocal5 = Module1.getDiscardedObjectsHospice(Module1.getGlobalHospice());
          ownedObject = m_pOwnedObject;
          Module1.discardObject(pDiscardedObjectsHospiceLocal5, ownedObject);
        }
        else if ( Module1.getIsAllowedToDeleteOwnedUnmanagedObjects() )
        {
          ownedObject = m_pOwnedObject;
          ConduitSize* pOwnedObjectLocal6 = ownedObject;
          if( pOwnedObjectLocal6 != null )
          {
            Module1.destroyConduitSize(pOwnedObjectLocal6);
            Module1.freeConduitSize((void*)pOwnedObjectLocal6);
          }
        }
        m_pOwnedObject = null;
      }
    }

    protected ConduitSize* getNativeObject()
    {
      return m_pOwnedObject;
    }

    internal ConduitSize* getNativeObjectAsConduitSize()
    {
      return m_pOwnedObject;
    }

    [HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        ReleaseUnmanagedResources(true);
      }
      else
      {
        ReleaseUnmanagedResources(false);
      }
    }

    /// <summary>
    /// Dispose
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      System.GC.SuppressFinalize(this);
    }
  }

  internal unsafe class ConduitSizeIteratorProxy : IDisposable
  {
    protected ConduitSizeIterator* m_pOwnedObject;

    internal ConduitSizeIteratorProxy(ConduitSizeIterator* @object)
    {
      m_pOwnedObject = @object;
      if( @object == null )
      {
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\gensrc\\APIConduitSizesProxy.cpp", 212, "Autodesk::Revit::Proxy::DB::Electrical::ConduitSizeIteratorProxy::ConduitSizeIteratorProxy"), "object");
      }
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      ConduitSizeIterator* ownedObject = m_pOwnedObject;
      if( ownedObject != null )
      {
        if( disposing )
        {
          ConduitSizeIterator* pOwnedObjectLocal6 = ownedObject;
          Module1.destroyConduitSizeIterator(pOwnedObjectLocal6);
          Module1.delete((void*)pOwnedObjectLocal6, 32ul);
        }
        else if ( Module1.getGlobalHospice() != null )
        {
          DiscardedObjectsHospice* pDiscardedObjectsHospiceLocal7 = Module1.getDiscardedObjectsHospice(Module1.getGlobalHospice());
          ownedObject = m_pOwnedObject;
          Module1.discardObject(pDiscardedObjectsHospiceLocal7, ownedObject);
        }
        else if ( Module1.getIsAllowedToDeleteOwnedUnmanagedObjects() )
        {
          ownedObject = m_pOwnedObject;
          ConduitSizeIterator* pOwnedObjectLocal8 = ownedObject;
          if( pOwnedObjectLocal8 != null )
          {
            Module1.destroyConduitSizeIterator(pOwnedObjectLocal8);
            Module1.delete((void*)pOwnedObjectLocal8, 32ul);
          }
        }
        m_pOwnedObject = null;
      }
    }

    protected ConduitSizeIterator* getNativeObject()
    {
      return m_pOwnedObject;
    }

    internal ConduitSizeIterator* getNativeObjectAsConduitSizeIterator()
    {
      return m_pOwnedObject;
    }

    [HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        ReleaseUnmanagedResources(true);
      }
      else
      {
        ReleaseUnmanagedResources(false);
      }
    }

    /// <summary>
    /// Dispose
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      System.GC.SuppressFinalize(this);
    }
  }
}

namespace Autodesk.Revit
{
  internal unsafe class WeakObjectHandle : IDisposable
  {
    private WeakProxyLink* m_weakPtr;

    private void DisposeManaged()
    {
      deleteWeakPointer();
    }

    private void DisposeUnmanaged()
    {
      deleteWeakPointer();
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal bool isValid()
    {
      return m_weakPtr != null && Module1.getProxyLinkTarget((ProxyLink*)m_weakPtr) != null;
    }

    internal ConduitSizeSet* getValidPtr()
    {
      Module1.validateManagedInstance((void*)m_weakPtr);
      ConduitSizeSet* validPtr = (ConduitSizeSet*)Module1.getProxyLinkTarget((ProxyLink*)m_weakPtr);
      Module1.validateNativeInstance((void*)validPtr);
      return validPtr;
    }

    private void deleteWeakPointer()
    {
      try
      {
        WeakProxyLink* weakPtr = m_weakPtr;
        if( weakPtr != null )
        {
          Module1.deleteWeakProxyLink(weakPtr, 1u);
        }
      }
      finally
      {
        m_weakPtr = null;
      }
    }

    [HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        deleteWeakPointer();
      }
      else
      {
        deleteWeakPointer();
      }
    }

    /// <summary>
    /// Dispose
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      System.GC.SuppressFinalize(this);
    }
  }
}

namespace Autodesk.Revit.Proxy.DB.Electrical
{
  internal unsafe class ConduitSizesProxy : IDisposable
  {
    protected readonly WeakObjectHandle m_wpRefObject;
    protected ConduitSizeSet* m_pOwnedObject;

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      ConduitSizeSet* ownedObject = m_pOwnedObject;
      if( ownedObject != null )
      {
        if( disposing )
        {
          ConduitSizeSet* pOwnedObjectLocal4 = ownedObject;
          Module1.destroyConduitSizeSet(pOwnedObjectLocal4);
          Module1.freeConduitSizeSet((void*)pOwnedObjectLocal4);
        }
        else if ( Module1.getGlobalHospice() != null )
        {
          DiscardedObjectsHospice* pDiscardedObjectsHospiceLocal5 = Module1.getDiscardedObjectsHospice(Module1.getGlobalHospice());
          ownedObject = m_pOwnedObject;
          Module1.discardObject(pDiscardedObjectsHospiceLocal5, ownedObject);
        }
        else if ( Module1.getIsAllowedToDeleteOwnedUnmanagedObjects() )
        {
          ownedObject = m_pOwnedObject;
          ConduitSizeSet* pOwnedObjectLocal6 = ownedObject;
          if( pOwnedObjectLocal6 != null )
          {
            Module1.destroyConduitSizeSet(pOwnedObjectLocal6);
            Module1.freeConduitSizeSet((void*)pOwnedObjectLocal6);
          }
        }
        m_pOwnedObject = null;
      }
    }

    public bool IsValidObject
    {
      [return: MarshalAs(UnmanagedType.U1)]
      get
      {
        bool retVal;
        if( m_pOwnedObject != null )
        {
          retVal = true;
        }
        else
        {
          retVal = m_wpRefObject.isValid();
        }
        return retVal;
      }
    }

    protected ConduitSizeSet* getNativeObject()
    {
      ConduitSizeSet* nativeObjectTemp = m_pOwnedObject;
      if( nativeObjectTemp != null )
      {
        return nativeObjectTemp;
      }
      else
      {
        return m_wpRefObject.getValidPtr();
      }
    }

    internal ConduitSizeSet* getNativeObjectAsConduitSizeSet()
    {
      return getNativeObject();
    }

    [HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          ReleaseUnmanagedResources(true);
        }
        finally
        {
          m_wpRefObject.Dispose();
        }
      }
      else
      {
        ReleaseUnmanagedResources(false);
      }
    }

    /// <summary>
    /// Dispose
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      System.GC.SuppressFinalize(this);
    }
  }

  internal unsafe class ConduitSizeSettingIteratorProxy : IDisposable
  {
    protected ConduitSizeSettingIterator* m_pOwnedObject;

    internal ConduitSizeSettingIteratorProxy(ConduitSizeSettingIterator* @object)
    {
      m_pOwnedObject = @object;
      if( @object == null )
      {
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\gensrc\\APIConduitSizesElemProxy.cpp", 32, "Autodesk::Revit::Proxy::DB::Electrical::ConduitSizeSettingIteratorProxy::ConduitSizeSettingIteratorProxy"), "object");
      }
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      ConduitSizeSettingIterator* ownedObject = m_pOwnedObject;
      if( ownedObject != null )
      {
        if( disposing )
        {
          ConduitSizeSettingIterator* pOwnedObjectLocal4 = ownedObject;
          Module1.destroyConduitSizeSettingIterator(pOwnedObjectLocal4);
          Module1.delete((void*)pOwnedObjectLocal4, 32ul);
        }
        else if ( Module1.getGlobalHospice() != null )
        {
          DiscardedObjectsHospice* pDiscardedObjectsHospiceLocal5 = Module1.getDiscardedObjectsHospice(Module1.getGlobalHospice());
          ownedObject = m_pOwnedObject;
          Module1.discardObject(pDiscardedObjectsHospiceLocal5, ownedObject);
        }
        else if ( Module1.getIsAllowedToDeleteOwnedUnmanagedObjects() )
        {
          ownedObject = m_pOwnedObject;
          ConduitSizeSettingIterator* pOwnedObjectLocal6 = ownedObject;
          if( pOwnedObjectLocal6 != null )
          {
            Module1.destroyConduitSizeSettingIterator(pOwnedObjectLocal6);
            Module1.delete((void*)pOwnedObjectLocal6, 32ul);
          }
        }
        m_pOwnedObject = null;
      }
    }

    protected ConduitSizeSettingIterator* getNativeObject()
    {
      return m_pOwnedObject;
    }

    internal ConduitSizeSettingIterator* getNativeObjectAsConduitSizeSettingIterator()
    {
      return m_pOwnedObject;
    }

    [HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        ReleaseUnmanagedResources(true);
      }
      else
      {
        ReleaseUnmanagedResources(false);
      }
    }

    /// <summary>
    /// Dispose
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      System.GC.SuppressFinalize(this);
    }
  }

  internal unsafe class ConduitSizeSettingsProxy : ElementProxy
  {
    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      return;
    }

    /// <summary>
    /// Dispose
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          DisposeManaged();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        try
        {
          DisposeUnmanaged();
        }
        finally
        {
          base.Dispose(false);
        }
      }
    }
  }

  internal unsafe class ConduitTypeProxy : MEPCurveTypeProxy
  {
    internal ConduitTypeProxy(ConduitType* @object, [MarshalAs(UnmanagedType.U1)] bool owned)
        : base((AbsCurveType*)@object, owned)
    {
    }

    internal ConduitTypeProxy(ConduitType* @object)
        : base((AbsCurveType*)@object)
    {
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      return;
    }

    /// <summary>
    /// Dispose
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        try
        {
          DisposeManaged();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        try
        {
          DisposeUnmanaged();
        }
        finally
        {
          base.Dispose(false);
        }
      }
    }
  }
}

namespace Autodesk.Revit.Proxy.DB
{
  internal unsafe class FabricationAncillaryUsageProxy : IDisposable
  {
    protected FabricationAncillaryUsage* m_pOwnedObject;

    internal FabricationAncillaryUsageProxy(FabricationAncillaryUsage* @object)
    {
      m_pOwnedObject = @object;
      if( @object == null )
      {
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\gensrc\\APIFabricationAncillaryUsageProxy.cpp", 27, "Autodesk::Revit::Proxy::DB::FabricationAncillaryUsageProxy::FabricationAncillaryUsageProxy"), "object");
      }
    }

    /// <summary>
    /// Release all unmanaged resources
    /// </summary>
    private void DisposeManaged()
    {
      ReleaseUnmanagedResources(true);
    }

    private void DisposeUnmanaged()
    {
      ReleaseUnmanagedResources(false);
    }

    internal virtual void ReleaseUnmanagedResources([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      FabricationAncillaryUsage* ownedObject = m_pOwnedObject;
      if( ownedObject != null )
      {
        if( disposing )
        {
          FabricationAncillaryUsage* pOwnedObjectLocal4 = ownedObject;
          Module1.destroyFabricationAncillaryUsage(pOwnedObjectLocal4);
          Module1.delete((void*)pOwnedObjectLocal4, 56ul);
        }
        else if ( Module1.getGlobalHospice() != null )
        {
          DiscardedObjectsHospice* pDiscardedObjectsHospiceLocal5 = Module1.getDiscardedObjectsHospice(Module1.getGlobalHospice());
          ownedObject = m_pOwnedObject;
          Module1.discardObject(pDiscardedObjectsHospiceLocal5, ownedObject);
        }
        else if ( Module1.getIsAllowedToDeleteOwnedUnmanagedObjects() )
        {
          ownedObject = m_pOwnedObject;
          FabricationAncillaryUsage* pOwnedObjectLocal6 = ownedObject;
          if( pOwnedObjectLocal6 != null )
          {
            Module1.destroyFabricationAncillaryUsage(pOwnedObjectLocal6);
            Module1.delete((void*)pOwnedObjectLocal6, 56ul);
          }
        }
        m_pOwnedObject = null;
      }
    }

    protected FabricationAncillaryUsage* getNativeObject()
    {
      return m_pOwnedObject;
    }

    internal FabricationAncillaryUsage* getNativeObjectAsFabricationAncillaryUsage()
    {
      return m_pOwnedObject;
    }

    [HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
    {
      if( A_0 )
      {
        ReleaseUnmanagedResources(true);
      }
      else
      {
        ReleaseUnmanagedResources(false);
      }
    }

    /// <summary>
    /// Dispose
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      System.GC.SuppressFinalize(this);
    }
  }
}
