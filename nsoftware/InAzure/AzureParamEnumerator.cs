/*
 * Typed enumerator over a non-generic IEnumerator that runs each raw item through the supplied
 * wrap delegate on every Current read, passing null through. MoveNext and Reset are forwarded, and
 * Dispose only drops the inner enumerator.
 */
using System.Collections;
using System.Collections.Generic;
namespace nsoftware.InAzure{
  public class AzureParamEnumerator : IEnumerator<AzureParam> {
    private core.WrapDelegate Wrap;

    private IEnumerator m_Enumerator = null;

    protected object WrapHelper(object o) {
      return o == null ? null : Wrap.Invoke(o);
    }

    internal AzureParamEnumerator( IEnumerator enumerator,core.WrapDelegate wrap) {
      m_Enumerator = enumerator;
      this.Wrap = wrap;
    }

    public AzureParam Current {
      get { return (AzureParam)WrapHelper(m_Enumerator.Current); }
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
