/*
 * Pairs a string payload with an offset and a size, and can hand the payload out through a second
 * holder owned by each instance.
 */
using System;
using System.Windows.Forms;
using nsoftware.core.j2cs;

namespace nsoftware.core {
  using System.Xml.Serialization;

  internal class DataChunk : System.ICloneable {
    private ibz10hq data = new ibz10hq();
    private ibz10hq dataCopy = new ibz10hq();
    private int offset;
    private int size;
    public DataChunk() {
    }


    /// <summary>
    /// offset and size are stored as given, with no check against the payload.
    /// </summary>
    public DataChunk(string data, int offset, int size) {
      this.data.h(data);
      this.offset = offset;
      this.size = size;
    }


    public string GetData() {
      return data.b();
    }


    /// <summary>
    /// Calls j on dataCopy, passes the b() and g() results from data to the two-argument b of
    /// dataCopy, then returns dataCopy.b(). The same dataCopy object is reused on every call.
    /// </summary>
    public string GetDataCopy() {
      dataCopy.j();
      dataCopy.b(data.b(), data.g());
      return dataCopy.b();
    }


    public int GetOffset() {
      return offset;
    }


    public int GetSize() {
      return size;
    }


    public void SetData(string value) {
      data.h(value);
    }


    public void SetOffset(int value) {
      offset = value;
    }


    public void SetSize(int value) {
      size = value;
    }


    /// <summary>
    /// The clone shares both the data and dataCopy holders with the original.
    /// </summary>
    public object Clone() {
      return MemberwiseClone();
    }
  }
}
