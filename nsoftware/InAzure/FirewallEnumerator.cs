/*
 * Typed enumerator that forwards MoveNext and Reset to an inner IEnumerator and runs each item
 * through the wrap delegate on every Current read, passing null through. After Dispose the inner
 * enumerator is gone, so later calls throw NullReferenceException.
 */
using System.Collections;
using System.Collections.Generic;
namespace nsoftware.InAzure{
  public class FirewallEnumerator : IEnumerator<Firewall> {
    private core.WrapDelegate Wrap;

    private IEnumerator m_Enumerator = null;

    protected object WrapHelper(object o) {
      return o == null ? null : Wrap.Invoke(o);
    }

    internal FirewallEnumerator( IEnumerator enumerator,core.WrapDelegate wrap) {
      m_Enumerator = enumerator;
      this.Wrap = wrap;
    }

    public Firewall Current {
      get { return (Firewall)WrapHelper(m_Enumerator.Current); }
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
