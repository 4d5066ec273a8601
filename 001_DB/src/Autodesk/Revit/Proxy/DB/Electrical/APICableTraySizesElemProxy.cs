using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Autodesk.Revit.Exceptions;
using Autodesk.Revit.Proxy.Exceptions;
using Autodesk.Revit.Proxy.DB;

namespace Autodesk.Revit.Proxy.DB.Electrical
{
  internal unsafe class CableTraySizeIteratorProxy : IDisposable
  {
    protected CableTraySizeIterator* m_pOwnedObject;

    internal CableTraySizeIteratorProxy(CableTraySizeIterator* @object)
    {
      m_pOwnedObject = @object;
      if( @object == null )
      {
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\gensrc\\APICableTraySizesElemProxy.cpp", 30, "Autodesk::Revit::Proxy::DB::Electrical::CableTraySizeIteratorProxy::CableTraySizeIteratorProxy"), "object");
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
      CableTraySizeIterator* ownedObject = m_pOwnedObject;
      if( ownedObject != null )
      {
        if( disposing )
        {
          CableTraySizeIterator* pOwnedObjectLocal3 = ownedObject;
          Module1.destroyCableTraySizeIterator(pOwnedObjectLocal3);
          Module1.delete((void*)pOwnedObjectLocal3, 32ul);
        }
        else if ( Module1.getGlobalHospice() != null )
        {
          DiscardedObjectsHospice* pDiscardedObjectsHospiceLocal4 = Module1.getDiscardedObjectsHospice(Module1.getGlobalHospice());
          ownedObject = m_pOwnedObject;
          Module1.discardObject(pDiscardedObjectsHospiceLocal4, ownedObject);
        }
        else if ( Module1.getIsAllowedToDeleteOwnedUnmanagedObjects() )
        {
          ownedObject = m_pOwnedObject;
          CableTraySizeIterator* pOwnedObjectLocal5 = ownedObject;
          if( pOwnedObjectLocal5 != null )
          {
            Module1.destroyCableTraySizeIterator(pOwnedObjectLocal5);
            Module1.delete((void*)pOwnedObjectLocal5, 32ul);
          }
        }
        m_pOwnedObject = null;
      }
    }

    protected CableTraySizeIterator* getNativeObject()
    {
      return m_pOwnedObject;
    }

    internal CableTraySizeIterator* getNativeObjectAsCableTraySizeIterator()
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

  internal unsafe class CableTraySizesProxy : ElementProxy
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
}
