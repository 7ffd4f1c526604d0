/*
 * Builds RSA and DSA key objects from spec objects and encodes them as DER. The static a picks a
 * factory by algorithm name. On that factory, a7 turns a public spec into a public key and a8
 * turns a private spec into a private key, each checking the spec's runtime type and throwing on a
 * mismatch. Each key reads its values from the spec once, in its constructor, and compares by
 * value in Equals. Its dw() builds the encoding by nesting separately written pieces: an algorithm
 * identifier, the key fields, then the outer sequence.
 */
namespace nsoftware.core {
using System;
using nsoftware.core.j2cs;
using nsoftware.core;


/// <summary>
/// Factory for key objects built from key specs. Only "RSA" and "DSA" are known; any other name
/// throws.
/// </summary>
internal abstract class KeyFactory {
  /// <summary>
  /// Each algorithm overrides this. An override accepts only its own public spec class and throws
  /// System.Exception for anything else, null included.
  /// </summary>
  public abstract ibz10u a7(ibz10fl spec);
  /// <summary>
  /// Counterpart of a7 for private specs. For RSA the returned key type depends on whether the spec
  /// carries CRT values.
  /// </summary>
  public abstract ibz10d a8(ibz10fl spec);
  protected string provider = null;
  protected KeyFactory(string providerName) {
    provider = providerName;
  }
  public static KeyFactory a(string algorithm) {
    // Delegates with a null provider name.
    return a(algorithm, null);
  }
  public static KeyFactory a(string algorithm, string providerName) {
    // Names are matched with string.Equals, so the match is exact and case-sensitive: "rsa" or
    // "Dsa" reaches the throw. A null name fails with NullReferenceException before any
    // comparison.
    if ( algorithm.Equals("RSA") )
    {
      return new RsaKeyFactory(providerName);
    }
    else if ( algorithm.Equals("DSA") )
    {
      return new DsaKeyFactory(providerName);
    }
    else
    {
      throw new System.Exception("Unknown private key algorithm: " + algorithm);
    }
  }
}


/// <summary>
/// Plain holder for n and e with no validation, so null values pass through until a key's dw() or
/// Equals dereferences them.
/// </summary>
internal class RsaPublicKeySpec : ibz10fl {
  private ibz10gs modulus = null;
  private ibz10gs publicExponent = null;
  public RsaPublicKeySpec(ibz10gs modulusValue, ibz10gs publicExponentValue) {
    modulus = modulusValue;
    publicExponent = publicExponentValue;
  }
  public ibz10gs a() {
    return modulus;
  }
  public ibz10gs b() {
    return publicExponent;
  }
}


internal class RsaPrivateKeySpec : ibz10fl {
  private ibz10gs modulus = null;
  private ibz10gs privateExponent = null;
  public RsaPrivateKeySpec(ibz10gs modulusValue, ibz10gs privateExponentValue) {
    modulus = modulusValue;
    privateExponent = privateExponentValue;
  }
  public ibz10gs h() {
    return modulus;
  }
  public ibz10gs g() {
    return privateExponent;
  }
}


/// <summary>
/// Derives from RsaPrivateKeySpec, so it passes a8's private-spec check. Accessor letters do not
/// follow the constructor order: h is n, g is d, e is e, b is p, c is q, f is dP, a is dQ and d is
/// qInv.
/// </summary>
internal class RsaPrivateCrtKeySpec : RsaPrivateKeySpec {
  private ibz10gs publicExponent = null;
  private ibz10gs primeP = null;
  private ibz10gs primeQ = null;
  private ibz10gs primeExponentP = null;
  private ibz10gs primeExponentQ = null;
  private ibz10gs crtCoefficient = null;
  public RsaPrivateCrtKeySpec(ibz10gs modulusValue, ibz10gs publicExponentValue, ibz10gs privateExponentValue, ibz10gs primePValue, ibz10gs primeQValue, ibz10gs primeExponentPValue, ibz10gs primeExponentQValue, ibz10gs crtCoefficientValue) :
    base(modulusValue, privateExponentValue) {
    publicExponent = publicExponentValue;
    primeP = primePValue;
    primeQ = primeQValue;
    primeExponentP = primeExponentPValue;
    primeExponentQ = primeExponentQValue;
    crtCoefficient = crtCoefficientValue;
  }
  public ibz10gs e() {
    return publicExponent;
  }
  public ibz10gs b() {
    return primeP;
  }
  public ibz10gs c() {
    return primeQ;
  }
  public ibz10gs f() {
    return primeExponentP;
  }
  public ibz10gs a() {
    return primeExponentQ;
  }
  public ibz10gs d() {
    return crtCoefficient;
  }
}


internal class RsaKeyFactory : KeyFactory {
  /// <summary>
  /// Created only by a7 from an RsaPublicKeySpec; n and e are taken from the spec once and never
  /// changed afterwards.
  /// </summary>
  private class RsaPublicKey : ibz10g3 {
    private ibz10gs modulus = null;
    private ibz10gs publicExponent = null;
    internal RsaPublicKey(RsaPublicKeySpec spec) {
      modulus = spec.a();
      publicExponent = spec.b();
    }
    public ibz10gs s() {
      return publicExponent;
    }
    public ibz10gs dv() {
      return modulus;
    }
    /// <summary>
    /// SubjectPublicKeyInfo: the algorithm sequence, then a bit string holding the sequence
    /// (modulus, exponent). The leading 0 byte is the count of unused bits.
    /// </summary>
    public byte[] dw() {
      // Each stage uses a fresh writer and collects its bytes with m(), so the algorithm
      // identifier is finished before the key fields are written. Tags 2, 3 and 48 are the DER
      // INTEGER, BIT STRING and SEQUENCE tags.
      ibz10au writer = new ibz10au();
      writer.b("1.2.840.113549.1.1.1");
      writer.aa();
      byte[] algorithmId = writer.m();
      writer = new ibz10au();
      writer.a(modulus.k(), 2);
      writer.a(publicExponent.k(), 2);
      writer.i();
      byte[] keyData = writer.m();
      // Shifts the key sequence right by one byte to make room for the leading count. For a
      // 140-byte key sequence the bit string content is 141 bytes.
      byte[] bitString = new byte[keyData.Length + 1];
      Array.Copy(keyData, 0, bitString, 1, keyData.Length);
      bitString[0] = 0;
      writer = new ibz10au();
      writer.a(algorithmId, 48);
      writer.a(bitString, 3);
      writer.i();
      return writer.m();
    }
    public override int GetHashCode() {
      return base.GetHashCode();
    }
    /// <summary>
    /// Goes through the other object's accessors, so any ibz10g3 with an equal modulus and exponent
    /// counts as equal, not only this class.
    /// </summary>
    public override bool Equals(object obj) {
      if (! (obj is ibz10g3))
      {
        return false;
      }
      ibz10g3 other = ( ibz10g3 )obj;
      return other.dv().Equals(modulus) && other.s().Equals(publicExponent);
    }
  }
  /// <summary>
  /// Built by a8 for a plain RsaPrivateKeySpec. With only n and d it carries too few values for the
  /// PrivateKeyInfo form that the CRT key produces.
  /// </summary>
  private class RsaPrivateKey : ibz10t {
    private ibz10gs modulus = null;
    private ibz10gs privateExponent = null;
    internal RsaPrivateKey(RsaPrivateKeySpec spec) {
      modulus = spec.h();
      privateExponent = spec.g();
    }
    public ibz10gs du() {
      return privateExponent;
    }
    public ibz10gs dv() {
      return modulus;
    }
    /// <summary>
    /// This key type has no encoding and always returns null.
    /// </summary>
    public byte[] dw() {
      return null;
    }
    public override int GetHashCode() {
      return base.GetHashCode();
    }
    public override bool Equals(object obj) {
      if (! (obj is ibz10t))
      {
        return false;
      }
      ibz10t other = ( ibz10t )obj;
      return other.dv().Equals(modulus) && other.du().Equals(privateExponent);
    }
  }
  /// <summary>
  /// Built by a8 for an RsaPrivateCrtKeySpec. It keeps all eight values, mapped from the spec's
  /// accessors in the order given on that class.
  /// </summary>
  private class RsaPrivateCrtKey : ibz10ft {
    private ibz10gs modulus = null;
    private ibz10gs privateExponent = null;
    private ibz10gs publicExponent = null;
    private ibz10gs primeP = null;
    private ibz10gs primeQ = null;
    private ibz10gs primeExponentP = null;
    private ibz10gs primeExponentQ = null;
    private ibz10gs crtCoefficient = null;
    internal RsaPrivateCrtKey(RsaPrivateCrtKeySpec spec) {
      modulus = spec.h();
      privateExponent = spec.g();
      publicExponent = spec.e();
      primeP = spec.b();
      primeQ = spec.c();
      primeExponentP = spec.f();
      primeExponentQ = spec.a();
      crtCoefficient = spec.d();
    }
    public ibz10gs z() {
      return publicExponent;
    }
    public ibz10gs aa() {
      return primeP;
    }
    public ibz10gs ab() {
      return primeQ;
    }
    public ibz10gs ac() {
      return primeExponentP;
    }
    public ibz10gs ad() {
      return primeExponentQ;
    }
    public ibz10gs ae() {
      return crtCoefficient;
    }
    public ibz10gs du() {
      return privateExponent;
    }
    public ibz10gs dv() {
      return modulus;
    }
    /// <summary>
    /// PrivateKeyInfo: version 0, the algorithm sequence, then an octet string (tag 4) holding the
    /// RSAPrivateKey sequence. Its fields are in the order the DER structure requires: version, n,
    /// e, d, p, q, dP, dQ, qInv.
    /// </summary>
    public byte[] dw() {
      ibz10au writer = new ibz10au();
      writer.b("1.2.840.113549.1.1.1");
      writer.aa();
      byte[] algorithmId = writer.m();
      writer = new ibz10au();
      writer.c(0);
      writer.a(modulus.k(), 2);
      writer.a(publicExponent.k(), 2);
      writer.a(privateExponent.k(), 2);
      writer.a(primeP.k(), 2);
      writer.a(primeQ.k(), 2);
      writer.a(primeExponentP.k(), 2);
      writer.a(primeExponentQ.k(), 2);
      writer.a(crtCoefficient.k(), 2);
      writer.i();
      byte[] keyData = writer.m();
      writer = new ibz10au();
      writer.c(0);
      writer.a(algorithmId, 48);
      // The whole inner sequence becomes the octet string's content, so a reader must decode that
      // content again to reach the key fields.
      writer.a(keyData, 4);
      writer.i();
      return writer.m();
    }
    public override int GetHashCode() {
      return base.GetHashCode();
    }
    public override bool Equals(object obj) {
      if (! (obj is ibz10ft))
      {
        return false;
      }
      ibz10ft other = ( ibz10ft )obj;
      // All eight components must match, and the other object only has to implement ibz10ft.
      return other.dv().Equals(modulus) && other.z().Equals(publicExponent) && other.du().Equals(privateExponent) && other.aa().Equals(primeP) && other.ab().Equals(primeQ) && other.ac().Equals(primeExponentP) && other.ad().Equals(primeExponentQ) && other.ae().Equals(crtCoefficient);
    }
  }
  internal RsaKeyFactory(string providerName) :
    base(providerName) {
  }
  public override ibz10u a7(ibz10fl spec) {
    if (! (spec is RsaPublicKeySpec))
    {
      throw new System.Exception("KeySpec must be an RSA public key spec.");
    }
    return new RsaPublicKey(( RsaPublicKeySpec )spec);
  }
  public override ibz10d a8(ibz10fl spec) {
    if (! (spec is RsaPrivateKeySpec))
    {
      // The message is the same as the public check, but this branch requires a private spec; a
      // CRT spec gets the full key type.
      throw new System.Exception("KeySpec must be an RSA public key spec.");
    }
    // Must follow the private-spec check. A CRT spec also passes that check, and this test then
    // picks the fuller key type; a plain private spec falls to the else branch.
    if (spec is RsaPrivateCrtKeySpec)
    {
      return new RsaPrivateCrtKey(( RsaPrivateCrtKeySpec )spec);
    }
    else
    {
      return new RsaPrivateKey(( RsaPrivateKeySpec )spec);
    }
  }
}


/// <summary>
/// The constructor takes y, p, q, g in that order, but the accessors are c for y, a for p, d for q
/// and b for g.
/// </summary>
internal class DsaPublicKeySpec : ibz10fl {
  private ibz10gs publicValue = null;
  private ibz10gs prime = null;
  private ibz10gs subprime = null;
  private ibz10gs generator = null;
  public DsaPublicKeySpec(ibz10gs publicValueArg, ibz10gs primeArg, ibz10gs subprimeArg, ibz10gs generatorArg) {
    publicValue = publicValueArg;
    prime = primeArg;
    subprime = subprimeArg;
    generator = generatorArg;
  }
  public ibz10gs c() {
    return publicValue;
  }
  public ibz10gs a() {
    return prime;
  }
  public ibz10gs d() {
    return subprime;
  }
  public ibz10gs b() {
    return generator;
  }
}


/// <summary>
/// Same constructor order as the public spec, with x in place of y. Yet the letters differ: b is x
/// and c is g, while a and d stay p and q.
/// </summary>
internal class DsaPrivateKeySpec : ibz10fl {
  private ibz10gs privateValue = null;
  private ibz10gs prime = null;
  private ibz10gs subprime = null;
  private ibz10gs generator = null;
  public DsaPrivateKeySpec(ibz10gs privateValueArg, ibz10gs primeArg, ibz10gs subprimeArg, ibz10gs generatorArg) {
    privateValue = privateValueArg;
    prime = primeArg;
    subprime = subprimeArg;
    generator = generatorArg;
  }
  public ibz10gs b() {
    return privateValue;
  }
  public ibz10gs a() {
    return prime;
  }
  public ibz10gs d() {
    return subprime;
  }
  public ibz10gs c() {
    return generator;
  }
}


internal class DsaKeyFactory : KeyFactory {
  /// <summary>
  /// Shared shape for p, q and g, read through dr, ds and dt. Each DSA key creates its own instance
  /// from its spec.
  /// </summary>
  private class DsaParams : ibz10fn {
    private ibz10gs prime = null;
    private ibz10gs subprime = null;
    private ibz10gs generator = null;
    internal DsaParams(ibz10gs primeArg, ibz10gs subprimeArg, ibz10gs generatorArg) {
      prime = primeArg;
      subprime = subprimeArg;
      generator = generatorArg;
    }
    public ibz10gs dr() {
      return prime;
    }
    public ibz10gs ds() {
      return subprime;
    }
    public ibz10gs dt() {
      return generator;
    }
  }
  private class DsaPublicKey : ibz10ds {
    private ibz10gs publicValue = null;
    private ibz10fn parameters = null;
    internal DsaPublicKey(DsaPublicKeySpec spec) {
      publicValue = spec.c();
      // Passes a, d, b so that the parameters receive p, q, g in that order.
      parameters = new DsaParams(spec.a(), spec.d(), spec.b());
    }
    public ibz10gs l() {
      return publicValue;
    }
    public ibz10fn m() {
      return parameters;
    }
    /// <summary>
    /// The DSA parameters p, q and g are nested in the algorithm sequence after the OID. The public
    /// value goes in a bit string as a single INTEGER.
    /// </summary>
    public byte[] dw() {
      // p, q and g are written as three INTEGERs. They are then wrapped in a SEQUENCE that follows
      // the DSA OID inside the algorithm identifier.
      ibz10au writer = new ibz10au();
      writer.a(parameters.dr().k(), 2);
      writer.a(parameters.ds().k(), 2);
      writer.a(parameters.dt().k(), 2);
      byte[] paramData = writer.m();
      writer = new ibz10au();
      writer.b("1.2.840.10040.4.1");
      writer.a(paramData, 48);
      byte[] algorithmId = writer.m();
      writer = new ibz10au();
      writer.a(publicValue.k(), 2);
      byte[] keyData = writer.m();
      byte[] bitString = new byte[keyData.Length + 1];
      Array.Copy(keyData, 0, bitString, 1, keyData.Length);
      keyData[0] = 0;
      writer = new ibz10au();
      writer.a(algorithmId, 48);
      writer.a(bitString, 3);
      writer.i();
      return writer.m();
    }
    public override int GetHashCode() {
      return base.GetHashCode();
    }
    public override bool Equals(object obj) {
      if (! (obj is ibz10ds))
      {
        return false;
      }
      ibz10ds other = ( ibz10ds )obj;
      ibz10fn otherParams = other.m();
      // Domain parameters are compared component by component before the public value, and any
      // ibz10ds implementation can match.
      return otherParams.dr().Equals(parameters.dr()) && otherParams.ds().Equals(parameters.ds()) && otherParams.dt().Equals(parameters.dt()) && other.l().Equals(publicValue);
    }
  }
  private class DsaPrivateKey : ibz10g2 {
    private ibz10gs privateValue = null;
    private ibz10fn parameters = null;
    internal DsaPrivateKey(DsaPrivateKeySpec spec) {
      privateValue = spec.b();
      // Here the generator comes from c, not from b as on the public spec.
      parameters = new DsaParams(spec.a(), spec.d(), spec.c());
    }
    public ibz10gs h() {
      return privateValue;
    }
    public ibz10fn m() {
      return parameters;
    }
    /// <summary>
    /// PrivateKeyInfo for DSA: version 0, the algorithm with parameters, then the INTEGER private
    /// value inside an octet string.
    /// </summary>
    public byte[] dw() {
      ibz10au writer = new ibz10au();
      writer.a(parameters.dr().k(), 2);
      writer.a(parameters.ds().k(), 2);
      writer.a(parameters.dt().k(), 2);
      byte[] paramData = writer.m();
      writer = new ibz10au();
      writer.b("1.2.840.10040.4.1");
      writer.a(paramData, 48);
      byte[] algorithmId = writer.m();
      writer = new ibz10au();
      writer.a(privateValue.k(), 2);
      byte[] keyData = writer.m();
      writer = new ibz10au();
      writer.c(0);
      writer.a(algorithmId, 48);
      writer.a(keyData, 4);
      writer.i();
      return writer.m();
    }
    public override int GetHashCode() {
      return base.GetHashCode();
    }
    public override bool Equals(object obj) {
      if (! (obj is ibz10g2))
      {
        return false;
      }
      ibz10g2 other = ( ibz10g2 )obj;
      ibz10fn otherParams = other.m();
      return otherParams.dr().Equals(parameters.dr()) && otherParams.ds().Equals(parameters.ds()) && otherParams.dt().Equals(parameters.dt()) && other.h().Equals(privateValue);
    }
  }
  internal DsaKeyFactory(string providerName) :
    base(providerName) {
  }
  public override ibz10u a7(ibz10fl spec) {
    if (! (spec is DsaPublicKeySpec))
    {
      throw new System.Exception("KeySpec must be a DSA public key spec.");
    }
    return new DsaPublicKey(( DsaPublicKeySpec )spec);
  }
  public override ibz10d a8(ibz10fl spec) {
    // DSA has no CRT-style variant, so every accepted private spec yields the same key type.
    if (! (spec is DsaPrivateKeySpec))
    {
      throw new System.Exception("KeySpec must be a DSA public key spec.");
    }
    return new DsaPrivateKey(( DsaPrivateKeySpec )spec);
  }
}
}
