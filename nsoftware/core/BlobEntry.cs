/*
 * Holds the listing properties of one blob as a mutable record: eleven string properties plus a
 * content length. Each string property lives in its own ibz10hq holder created when the object is,
 * so the holders exist even after the parameterless constructor, and any getter can run before its
 * setter. The full constructor and the Set methods pass values to the matching holder's h, and the
 * Get methods return that holder's b(). contentLength is a plain long kept outside any holder.
 */
using System.Windows.Forms;
using nsoftware.core.j2cs;

namespace nsoftware.core {
  using System.Xml.Serialization;

  internal class BlobEntry {
    private ibz10hq name = new ibz10hq();
    private ibz10hq url = new ibz10hq();
    private ibz10hq lastModified = new ibz10hq();
    private ibz10hq contentType = new ibz10hq();
    private ibz10hq contentEncoding = new ibz10hq();
    private ibz10hq contentLanguage = new ibz10hq();
    private ibz10hq contentMd5 = new ibz10hq();
    private ibz10hq blobType = new ibz10hq();
    private ibz10hq leaseStatus = new ibz10hq();
    private ibz10hq snapshot = new ibz10hq();
    private ibz10hq etag = new ibz10hq();
    /// <summary>
    /// The only numeric property and the only one without a holder, so it starts at zero after the
    /// parameterless constructor.
    /// </summary>
    private long contentLength;
    public BlobEntry() {
    }


    /// <summary>
    /// The parameter order differs from the field order: snapshot comes second and etag fifth, so
    /// positional callers must follow this signature rather than the field list.
    /// </summary>
    public BlobEntry(string name, string snapshot, string url, string lastModified, string
     etag, string contentType, long contentLength, string contentEncoding, string contentLanguage, string contentMd5, string blobType
     , string leaseStatus) {
      this.name.h(name);
      this.snapshot.h(snapshot);
      this.url.h(url);
      this.lastModified.h(lastModified);
      this.etag.h(etag);
      this.contentType.h(contentType);
      this.contentLength = contentLength;
      this.contentEncoding.h(contentEncoding);
      this.contentLanguage.h(contentLanguage);
      this.contentMd5.h(contentMd5);
      this.blobType.h(blobType);
      this.leaseStatus.h(leaseStatus);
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


    public string GetContentType() {
      return contentType.b();
    }


    public string GetContentEncoding() {
      return contentEncoding.b();
    }


    public string GetContentLanguage() {
      return contentLanguage.b();
    }


    public string GetContentMd5() {
      return contentMd5.b();
    }


    public string GetBlobType() {
      return blobType.b();
    }


    public string GetLeaseStatus() {
      return leaseStatus.b();
    }


    public string GetSnapshot() {
      return snapshot.b();
    }


    public string GetETag() {
      return etag.b();
    }


    public long GetContentLength() {
      return contentLength;
    }


    public void SetName(string value) {
      name.h(value);
    }


    public void SetUrl(string value) {
      url.h(value);
    }


    public void SetLastModified(string value) {
      lastModified.h(value);
    }


    public void SetContentType(string value) {
      contentType.h(value);
    }


    public void SetContentEncoding(string value) {
      contentEncoding.h(value);
    }


    public void SetContentLanguage(string value) {
      contentLanguage.h(value);
    }


    public void SetContentMd5(string value) {
      contentMd5.h(value);
    }


    public void SetBlobType(string value) {
      blobType.h(value);
    }


    public void SetLeaseStatus(string value) {
      leaseStatus.h(value);
    }


    public void SetSnapshot(string value) {
      snapshot.h(value);
    }


    public void SetETag(string value) {
      etag.h(value);
    }


    public void SetContentLength(long value) {
      contentLength = value;
    }


    /// <summary>
    /// MemberwiseClone is shallow: the copy receives the same ibz10hq holder references as the
    /// original, so a Set call on either entry reaches holders that the other also reads. Only
    /// contentLength is copied by value.
    /// </summary>
    public object Clone() {
      return MemberwiseClone();
    }
  }
}
