/*
 * Asn1Value and its subclasses write themselves to an ibz10au through c6 and read themselves from
 * one through c7; each subclass sets its type number un in its constructor and overrides both. c()
 * runs c6 on a fresh ibz10au, stores writer.l() in d and returns writer.m(), while a(byte[]) wraps
 * the bytes in an ibz10au and runs c7. After reading, c(reader) compares the type found with un
 * and throws ibz10eg on a mismatch; Asn1AnyValue skips that check and takes its type from the
 * reader instead.
 */
namespace nsoftware.core {
using System;
using nsoftware.core.j2cs;
using nsoftware.core;


internal class Asn1Value {
  public void a(int type) {
    un = type;
  }
  public void a(bool value) {
    up = value;
  }
  public void b(bool value) {
    e = value;
  }
  public bool b() {
    return e;
  }
  public virtual void c6(ibz10au writer) {
    writer.a(uo, un);
  }
  public void a(byte[] data) {
    c7(new ibz10au(data));
  }
  public virtual void c7(ibz10au reader) {
    int length = reader.x();
    uo = reader.ab();
    if ( up )
      c(reader);
  }
  public byte[] c() {
    ibz10au writer = new ibz10au();
    c6(writer);
    byte[] encoded = writer.m();
    d = writer.l();
    return encoded;
  }
  protected internal void c(ibz10au reader) {
    // Both sides are masked with -33, which clears the bit of value 32, so types that differ only
    // in that bit match; for example 48 & -33 gives 16, equal to 16 & -33.
    int tag = reader.u() & -33;
    if ( tag != ( un & -33 ) )
    {
      throw new ibz10eg(222, "ASN type mismatch. Expected: " + un + " Found: " + reader.k());
    }
  }
  protected internal void a(ibz10au reader) {
    if ( reader.k() != un )
    {
      throw new ibz10eg(222, "ASN type mismatch. Expected: " + un + " Found: " + reader.k());
    }
  }
  protected internal void b(ibz10au reader) {
    un = reader.u();
  }
  internal int un = 5;
  internal byte[] uo = new byte[0];
  internal bool up = true;
  internal int d = 0;
  internal bool e = true;
  public Asn1Value() {
  }
}


/// <summary>
/// Clearing up makes the base c7 skip the type check, and b(reader) then records reader.u() as un.
/// </summary>
internal class Asn1AnyValue : Asn1Value {
  public Asn1AnyValue() {
    up = false;
  }
  public override void c7(ibz10au reader) {
    base.c7(reader);
    b(reader);
  }
}


internal class Asn1Null : Asn1Value {
  public Asn1Null() {
  }
}


internal class Asn1Integer : Asn1Value {
  internal int a;
  public Asn1Integer() {
    un = 2;
  }
  public override void c6(ibz10au writer) {
    writer.a(a, un);
  }
  public override void c7(ibz10au reader) {
    a = reader.w();
    c(reader);
  }
}


internal class Asn1BigInteger : Asn1Value {
  internal byte[] a = null;
  public Asn1BigInteger() {
    un = 2;
  }
  public override void c6(ibz10au writer) {
    writer.a(a, un);
  }
  public override void c7(ibz10au reader) {
    a = reader.ab();
    c(reader);
  }
}


internal class Asn1ObjectId : Asn1Value {
  internal string a;
  public Asn1ObjectId() {
    un = 6;
  }
  public override void c6(ibz10au writer) {
    writer.a(a, un);
  }
  public override void c7(ibz10au reader) {
    a = reader.p();
    c(reader);
  }
}


internal class Asn1UtcTime : Asn1Value {
  internal string a = "";
  public Asn1UtcTime() {
    un = 23;
  }
  public override void c6(ibz10au writer) {
    writer.a(ibz10cn.f(a), un);
  }
  public override void c7(ibz10au reader) {
    a = ibz10cn.c(reader.ab());
    // Like Asn1AnyValue, this takes un from the reader instead of checking it against 23.
    un = reader.u();
  }
}
}
