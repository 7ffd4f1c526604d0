/*
 * Holds a container's name, URL, last-modified value and ETag as a mutable, cloneable record, each
 * in its own ibz10hq holder created with the object. The four-argument constructor and the setters
 * hand values to h, and the getters read b().
 */
using System;
using System.Windows.Forms;
using nsoftware.core.j2cs;

namespace nsoftware.core {
  using System.Xml.Serialization;

  internal class ContainerEntry : System.ICloneable {
    private ibz10hq name = new ibz10hq();
    private ibz10hq url = new ibz10hq();
    private ibz10hq lastModified = new ibz10hq();
    private ibz10hq etag = new ibz10hq();
    public ContainerEntry() {
    }


    public ContainerEntry(string name, string url, string lastModified, string etag) {
      this.name.h(name);
      this.url.h(url);
      this.lastModified.h(lastModified);
      this.etag.h(etag);
    }


    public string GetName() {
      return name.b();
    }


    public string GetUrl() {
      return url.b();
    }


    public string GetLastModified() {
      return lastModified.b();
    }


    public string GetETag() {
      return etag.b();
    }


    public void SetName(string value) {
      name.h(value);
    }


    public void SetLastModified(string value) {
      lastModified.h(value);
    }


    public void SetETag(string value) {
      etag.h(value);
    }


    public void SetUrl(string value) {
      url.h(value);
    }


    /// <summary>
    /// Shallow copy: the clone and the original share all four holder objects.
    /// </summary>
    public object Clone() {
      return MemberwiseClone();
    }
  }
}
