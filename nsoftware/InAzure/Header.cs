/*
 * Wraps a HeaderData holding a field and a value. Getters read straight through, and setters
 * forward and rethrow a CoreException as an InAzureException built from it. The two-string
 * constructor hands both strings to HeaderData, and Clone wraps a copy of the data object so the
 * clone shares nothing with this instance.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using nsoftware.core;
namespace nsoftware.InAzure {
  [System.ComponentModel.TypeConverter(typeof(ExpandableObjectConverter))]
  public class Header:ICloneable, IDisposable, IPropertyDescriber {

    [DefaultValue("")]
    public string Field {
      get { return obj.GetField(); }
      set { 
        try {
          obj.SetField(value);
        } catch(CoreException ex) {
          throw new InAzureException(ex);
        }
      }
    }

    /// <summary>
    /// Data object behind both properties; Dispose sets it to null, and later access throws
    /// NullReferenceException.
    /// </summary>
    private HeaderData obj;
    [DefaultValue("")]
    public string Value {
      get { return obj.GetValue(); }
      set { 
        try {
          obj.SetValue(value);
        } catch(CoreException ex) {
          throw new InAzureException(ex);
        }
      }
    }

    /// <summary>
    /// Disposes the data object only when it implements IDisposable; a second call does nothing.
    /// </summary>
    public void Dispose() {
      if ((obj != null) && (obj is IDisposable)) {
        ((IDisposable)obj).Dispose();
      }
      obj = null;
    }

    internal HeaderData Unwrap () {
      return obj;
    }

    public Header() {
      obj = new HeaderData();
    }

    public Header(string field,string value) {
      obj = new HeaderData(field,value);
    }

    /// <summary>
    /// Keeps the given reference rather than copying it.
    /// </summary>
    internal Header(HeaderData obj) {
      this.obj = obj;
    }

    public object Clone() {
      return new Header((HeaderData)obj.Clone());
    }

    [EditorBrowsable(EditorBrowsableState.Never)]		public string[] GetDescriptiveProps() {
      if (obj is IPropertyDescriber) {
        return ((IPropertyDescriber)obj).GetDescriptiveProps();
      }
      return new string[0];
    }

    [EditorBrowsable(EditorBrowsableState.Never)]		public bool GetShouldSerialize() {
      if (obj is IPropertyDescriber) {
        return ((IPropertyDescriber)obj).GetShouldSerialize();
      }
      return false;
    }

  }

}
