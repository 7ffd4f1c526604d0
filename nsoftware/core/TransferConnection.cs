/*
 * Moves data between a connection and local storage. Outgoing data goes either to a
 * caller-supplied target stream, with running byte counts reported, or to the base connection.
 * Incoming data goes to a local stream or to a file opened at the stored path. Otherwise it is
 * buffered in c until a delimiter arrives and is then decoded into oa. The upload size is measured
 * from stream e or file f. The write handles i and j are released together by cc.
 */
namespace nsoftware.core {
using System;
using System.IO;
using nsoftware.core.j2cs;
internal class TransferConnection : ibz10e9 {
  internal TransferConnection(Object owner, Object state) : this(owner, null, state) { }
  protected internal ibz10fc c=new ibz10fc();
  protected internal System.String oa=null;
  protected internal ibz10f e=null;
  protected internal System.String f="";
  protected internal System.String ob="";
  protected internal int h=0;
  protected internal ibz10f i=null;
  private ibz10k j=null;
  internal long l=0L;
  protected internal ibz10bd[] m=new ibz10bd[]{new ibz10bd(),new ibz10bd()};
  protected internal int oc;
  internal int n=0;
  internal TransferConnection(Object owner,System.Net.Sockets.Socket socket,Object state) : base(owner,socket,state) {
    this.b0(60);
    this.z(true);
  }
  /// <summary>
  /// Takes ay from cm(); a zero result is replaced by 2 when cn() equals n and by 1 otherwise.
  /// </summary>
  internal override void q() {
    this.ay=this.cm();
    if (this.ay == 0) {
      this.ay=(this.cn() == this.n) ? 2 : 1;
    }
  }
  public System.String ab() {
    return ob;
  }
  /// <summary>
  /// A non-empty path clears any stream from d(stream). A later d(stream) still wins, because
  /// writes check i before j.
  /// </summary>
  public void g(System.String path) {
    this.ob=ibz10cn.k(path);
    if (this.ob.Length != 0) {
      this.i=null;
    }
  }
  public void d(ibz10f stream) {
    this.i=stream;
  }
  internal new void ad() {
    base.ad();
    this.aw=1;
  }
  internal void d(System.String text,int mode) {
    this.a(((ibz10a3)this).s.a(text),mode);
  }
  private void a(byte[] data,int mode) {
    this.a(data,0,data.Length,mode,null);
  }
  /// <summary>
  /// With a target, the bytes go to it and progress is counted unless mode is 1, and IOException
  /// becomes error 304. Without a target, the base connection sends them.
  /// </summary>
  internal void a(byte[] data,int offset,int count,int mode,ibz10f target) {
    if (target != null) {
      try {
        target.dg(data,offset,count);
        if (mode != 1) {
          this.a6(count,data);
        }
      }
      catch (System.IO.IOException ex) {
        throw new ibz10eg(304,ex.Message);
      }
    }
    else {
      base.a(data,offset,count,mode);
    }
  }
  /// <summary>
  /// Under the lock on w, the reset is skipped when c4() is true. Otherwise buffer c is cleared
  /// before the base call.
  /// </summary>
  internal void ce() {
    lock (((ibz10a3)this).w) {
      if (this.c4()) {
        return ;
      }
      this.t(false);
      this.c.c();
      base.a(true,true);
    }
  }
  protected internal bool cf() {
    return this.i != null || this.ob.Length != 0;
  }
  /// <summary>
  /// Returns the bytes left in e's stream, Length minus Position (for example 1000 - 200 = 800). If
  /// that throws IOException, it falls back to e.bi(), and any other exception gives 0. Without e,
  /// it returns the size of file f, throws 303 if that file is missing, and returns 0 for an empty
  /// name.
  /// </summary>
  protected internal long cb() {
    if (this.e != null) {
      try {
        try {
          System.IO.Stream stream=this.e.en;
          return stream.Length - stream.Position;
        }
        catch (System.IO.IOException) {
        }
        return this.e.bi();
      }
      catch (System.Exception) {
        return 0L;
      }
    }
    else {
      if ((Object)f != null && f.Length > 0) {
        ibz10g file=new ibz10g(f);
        if (!file.e()) {
          throw new ibz10eg(303,"Specified file does not exist.");
        }
        return file.a();
      }
      else {
        return 0L;
      }
    }
  }
  /// <summary>
  /// Opens the file at ob through ibz10k, calling b(position) only for a non-zero position. On
  /// IOException, h picks the outcome: 0 throws 304, 1 passes the error to g, and any other value
  /// drops it.
  /// </summary>
  protected internal virtual void b(long position) {
    try {
      if (position == 0L) {
        ibz10g existing=new ibz10g(ob);
        if (existing.e()) existing.g();
      }
      this.j=new ibz10k(this.ob,"w");
      this.j.a(position);
      if (position > 0L) this.j.b(position);
    }
    catch (System.IO.IOException) {
      ibz10eg error=new ibz10eg(304,"Cannot open/write file \"" + this.ob + "\".");
      switch (this.h) {
        case 0:
        throw error;
        case 1:
        this.g(error);
        break;
      }
    }
  }
  /// <summary>
  /// Stream i takes priority over file j, and if neither is open the data is discarded. Trailer
  /// must be non-null, and it is written only when non-empty. A failed write closes both handles
  /// before throwing 304.
  /// </summary>
  protected internal void a(byte[] data,int offset,int count,byte[] trailer) {
    if (this.i != null) {
      try {
        this.i.dg(data,offset,count);
        if (trailer.Length > 0) {
          this.i.df(trailer);
        }
      }
      catch (System.IO.IOException) {
        this.cc();
        throw new ibz10eg(304,"Cannot write to local stream.");
      }
    }
    else if (this.j != null) {
      try {
        this.j.a(data,offset,count);
        if (trailer.Length > 0) {
          this.j.a(trailer);
        }
      }
      catch (System.IO.IOException) {
        this.cc();
        throw new ibz10eg(304,"Cannot write file \"" + this.ob + "\".");
      }
    }
  }
  /// <summary>
  /// Stream i is closed only when co() is true. Both references are nulled in finally blocks even
  /// if closing fails.
  /// </summary>
  protected internal void cc() {
    if (this.i != null && this.co()) {
      try {
        try {
          this.i.di();
        }
        catch (System.IO.IOException) {
        }
      }
      finally {
        this.i=null;
      }
    }
    if (this.j != null) {
      try {
        try {
          this.j.a();
        }
        catch (System.IO.IOException) {
        }
      }
      finally {
        this.j=null;
      }
    }
  }
  internal bool cd() {
    return k(true);
  }
  /// <summary>
  /// An empty delimiter never matches. Example: a 2-byte delimiter at index 6 puts bytes 0-5 into
  /// oa and removes 8 bytes from c.
  /// </summary>
  internal bool k(bool consume) {
    int index=-1;
    int delimiterLength=0;
    byte[] delimiter=this.ci();
    if (delimiter.Length > 0) {
      index=c.b(delimiter);
      delimiterLength=delimiter.Length;
    }
    if (index != -1 && consume) {
      byte[] buffer=c.d();
      this.oa=b(buffer,0,index);
      c.a(0,index + delimiterLength);
    }
    return index != -1;
  }
  protected internal virtual System.String b(byte[] data,int offset,int count) {
    return ibz10cn.d(data,offset,count);
  }
  /// <summary>
  /// A complete chunk with an empty buffer is decoded whole. Otherwise the chunk is buffered, and a
  /// complete one gets the delimiter appended so its last line still ends. t(false) runs only once
  /// a delimited piece was taken.
  /// </summary>
  public override void a3(byte[] data,bool complete) {
    if (c.a() == 0 && complete) {
      this.oa=b(data,0,data.Length);
    }
    else {
      c.d(data);
      if (complete) {
        c.c(ibz10cn.c(this.ci()));
      }
      if (!cd()) {
        return ;
      }
    }
    this.t(false);
  }
  /// <summary>
  /// Counts only while hp is null, reporting the running total l with kind 0.
  /// </summary>
  public override void a6(int count,byte[] data) {
    if (this.hp == null) {
      this.l+=count;
      this.a5(0,this.l,data);
    }
  }
  public override void c1(int code,System.String text) {
  }
  public virtual void b7(int code) {
  }
  public virtual void a(int kind,long total,byte[] data,int offset,int count) {
    this.a5(kind,total,ibz10cn.i(data,offset,count));
  }
  public virtual void a5(int kind,long total,byte[] data) {
  }
  public virtual void b5(int code) {
  }
  protected internal static byte[] ny=ibz10cn.e(" ");
  protected internal static byte[] nz=ibz10cn.e("-");
}
}
