/*
 * Typed enumerator over a non-generic IEnumerator that converts each raw item through the supplied
 * wrap delegate whenever Current is read, passing null through. MoveNext and Reset are forwarded;
 * Dispose only drops the inner enumerator, so later calls throw NullReferenceException.
 */
using System.Collections;
using System.Collections.Generic;
namespace nsoftware.InAzure{
  public class XMLNamespaceEnumerator : IEnumerator<XMLNamespace> {
    private core.WrapDelegate Wrap;

    private IEnumerator m_Enumerator = null;

    protected object WrapHelper(object o) {
      return o == null ? null : Wrap.Invoke(o);
    }

    internal XMLNamespaceEnumerator( IEnumerator enumerator,core.WrapDelegate wrap) {
      m_Enumerator = enumerator;
      this.Wrap = wrap;
    }

    public XMLNamespace Current {
      get { return (XMLNamespace)WrapHelper(m_Enumerator.Current); }
    }
    
    object IEnumerator.Current {
      get { return WrapHelper(m_Enumerator.Current); }
    }

    public bool MoveNext() {
      return m_Enumerator.MoveNext();
    }

    public void Reset() {
      m_Enumerator.Reset();
    }
    
    public void Dispose() {
      m_Enumerator = null;
    }
  }
  
}
