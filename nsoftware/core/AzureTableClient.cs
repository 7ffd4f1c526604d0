/*
 * Drives the Azure Table service's Atom/XML interface over HTTP: creating, listing and deleting
 * tables, and reading, inserting, replacing, merging and deleting entities. Each public operation
 * configures the inherited connection, checks the table name, builds the resource path in base.v
 * and, for writes, an Atom entry body, then issues the request and converts a failure into an
 * error with the collected message. List responses are parsed by ParseEntries into tables or
 * entities, plus a parallel list of property sets keyed by PartitionKey_RowKey. a(int) selects one
 * entity and loads its properties into the shared properties list that WriteEntity sends.
 * Continuation markers read from response headers go back out on the next list call, and events
 * reach the owner only when it is an ibz10bj.
 */
using System;

namespace nsoftware.core
{
  internal class AzureTableClient : ibz10be
  {
    /// <summary>
    /// Position of the entity last selected by a(int); it is left unchanged when the list is empty
    /// or an index is rejected.
    /// </summary>
    private int entityIndex = 0;

    private ibz10hq tableName = new ibz10hq();

    /// <summary>
    /// Continuation markers: refilled from the response headers after each n() or t() call, and
    /// sent with the next GetEntities or t() request when non-empty.
    /// </summary>
    private ibz10hq nextPartitionKey = new ibz10hq();

    private ibz10hq nextRowKey = new ibz10hq();

    private ibz10hq nextTableName = new ibz10hq();

    /// <summary>
    /// Optional entity tag for If-Match on delete, replace and merge; when empty, those requests
    /// send "*" instead.
    /// </summary>
    private ibz10hq ifMatch = new ibz10hq();

    /// <summary>
    /// These entity fields describe the entity chosen by a(int); r() and f() use its partition and
    /// row keys.
    /// </summary>
    private ibz10hq entityId = new ibz10hq();

    private ibz10hq entityETag = new ibz10hq();

    private ibz10hq entityPartitionKey = new ibz10hq();

    private ibz10hq entityRowKey = new ibz10hq();

    private ibz10hq entityTimestamp = new ibz10hq();

    private nsoftware.core.j2cs.ibz10i tables = new nsoftware.core.j2cs.ibz10i();

    private nsoftware.core.j2cs.ibz10i entities = new nsoftware.core.j2cs.ibz10i();

    /// <summary>
    /// Working property list: filled from the selected entity by a(int), extended by
    /// a(string,int,string) and written out by WriteEntity.
    /// </summary>
    private nsoftware.core.j2cs.ibz10i properties = new nsoftware.core.j2cs.ibz10i();

    /// <summary>
    /// Parallel to entities: one property set per parsed entity, each tagged with its
    /// PartitionKey_RowKey key and searched by FindEntityProperties.
    /// </summary>
    private nsoftware.core.j2cs.ibz10i entityProperties = new nsoftware.core.j2cs.ibz10i();

    /// <summary>
    /// Stays null when the owner is not an ibz10bj, and then every event hook below drops its
    /// event.
    /// </summary>
    internal ibz10bj ahm = null;

    public AzureTableClient(object owner, object context) : base(owner, context)
    {
      if (owner is ibz10bj)
      {
        ahm = (ibz10bj) owner;
      }
      ((ibz10e9) this).a7 = true;
      aa.h("table.core.windows.net");
      c(1);
      // The reset runs inside a try so that an ibz10eg thrown by b2() or its base cannot escape
      // the constructor.
      try
      {
        b2();
      }
      catch (ibz10eg )
      {
      }
    }

    public string j()
    {
      return tableName.b();
    }

    public string m()
    {
      return nextPartitionKey.b();
    }

    public string p()
    {
      return nextRowKey.b();
    }

    public string v()
    {
      return nextTableName.b();
    }

    public string i()
    {
      return ifMatch.b();
    }

    public int h()
    {
      return entities.a();
    }

    public int u()
    {
      return entityIndex;
    }

    public string l()
    {
      return entityId.b();
    }

    public string s()
    {
      return entityETag.b();
    }
  
    public string d()
    {
      return entityPartitionKey.b();
    }

    public string w()
    {
      return entityRowKey.b();
    }

    public string o()
    {
      return entityTimestamp.b();
    }

    public void b(string value)
    {
      nextPartitionKey.h(value);
    }

    public void d(string value)
    {
      nextRowKey.h(value);
    }

    public void e(string value)
    {
      nextTableName.h(value);
    }

    public void c(string value)
    {
      tableName.h(value);
    }

    public void f(string value)
    {
      ifMatch.h(value);
    }

    /// <summary>
    /// Clearing properties first means a rejected index still leaves an empty property list. Zero
    /// entities with index 0 is a no-op, which lets GetEntities call a(0) after an empty response
    /// without failing. Any other index outside 0..count-1 raises 601.
    /// </summary>
    public void a(int index)
    {
      properties.Clear();
      if (entities.a() == 0 && index == 0)
      {
        return;
      }
      if (index < 0 || index >= entities.a())
      {
        throw new ibz10eg(601, "The index is out of range.");
      }
      entityIndex = index;
      ibz10d5 entity = (ibz10d5) entities.d(index);
      entityId.h(entity.c());
      entityETag.h(entity.a());
      entityTimestamp.h(entity.d());
      entityPartitionKey.h(entity.b());
      entityRowKey.h(entity.e());
      // Property sets are stored under partition key, underscore, row key, so partition "p1" and
      // row "r1" look up "p1_r1".
      ibz10hq key = new ibz10hq();
      key.h(entityPartitionKey.b());
      key.i("_");
      key.i(entityRowKey.b());
      int position = FindEntityProperties(key.b());
      if (position >= 0)
      {
        ibz10g0 propertySet = (ibz10g0) entityProperties.d(position);
        // Each stored property is passed through new ibz10g(source) before it is added, rather
        // than the stored object itself being added.
        for (int propertyIndex = 0; propertyIndex < propertySet.a().a(); propertyIndex++)
        {
          ibz10g source = (ibz10g) propertySet.a().d(propertyIndex);
          ibz10g copy = new ibz10g(source);
          properties.Add(copy);
        }
      }
    }

    /// <summary>
    /// Resets the names, continuation markers and all four lists before the base reset. ifMatch,
    /// entityIndex and the current entity fields are not touched here.
    /// </summary>
    public override void b2()
    {
      tableName.h("");
      nextPartitionKey.h("");
      nextRowKey.h("");
      nextTableName.h("");
      tables.Clear();
      entities.Clear();
      properties.Clear();
      entityProperties.Clear();
      base.b2();
    }

    /// <summary>
    /// Creates the table named in tableName by posting an Atom entry to /Tables whose only property
    /// is TableName. It returns 0 unless an exception is raised.
    /// </summary>
    public int c()
    {
      int result = 0;
      ab.h("201");
      au();
      ((HttpConnection) this).e(4);
      ((HttpConnection) this).al("POST");
      ao();
      ValidateTableName();
      base.v.h("/");
      base.v.i("Tables");
      ai();
      am();
      ar();
      ibz10hq body = new ibz10hq();
      body.i("<?xml version=\"1.0\"?>");
      body.i("<entry xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns=\"http://www.w3.org/2005/Atom\">");
      body.i("<title /> ");
      body.i("<updated>");
      ibz10hq updated = new ibz10hq();
      FormatTimestamp(updated);
      body.i(updated.b());
      body.i("</updated>");
      body.i("<author><name /></author>");
      body.i("<id/>");
      body.i("<content type=\"application/xml\">");
      body.i("<properties xmlns=\"http://schemas.microsoft.com/ado/2007/08/dataservices/metadata\">");
      body.i("<d:TableName xmlns:d=\"http://schemas.microsoft.com/ado/2007/08/dataservices\">");
      // tableName goes in unescaped; ValidateTableName has already limited it to ASCII letters and
      // digits.
      body.i(tableName.b());
      body.i("</d:TableName>");
      body.i("</properties>");
      body.i("</content>");
      body.i("</entry>");
      b(body.e());
      ibz10hq length = new ibz10hq();
      length.e(body.g());
      f("Content-Length", length.b());
      f("Content-Type", "application/atom+xml");
      at();
      n(base.w);
      try
      {
        ah(base.w.b());
      }
      catch (ibz10eg error)
      {
        ibz10hq message = new ibz10hq();
        m(message);
        if (message.d(""))
        {
          throw error;
        }
        throw new ibz10eg(601, message.b());
      }
      av();
      ibz10g1 xml = new ibz10g1(null, this);
      xml.e(true);
      ibz10hq response = new ibz10hq();
      response.c(bb());
      xml.s(response.b());
      return result;
    }

    /// <summary>
    /// Deletes one entity addressed as /table(PartitionKey='pk',RowKey='rk'). For table orders,
    /// keys p1 and r1, the path is /orders(PartitionKey='p1',RowKey='r1'). Unlike WriteEntity, this
    /// method accepts empty keys.
    /// </summary>
    public int b(string partitionKey, string rowKey)
    {
      int result = 0;
      ab.h("204");
      au();
      ((HttpConnection) this).e(4);
      ((HttpConnection) this).al("DELETE");
      ao();
      ValidateTableName();
      base.v.h("/");
      base.v.i(tableName.b());
      base.v.i("(PartitionKey='");
      base.v.i(partitionKey);
      base.v.i("',");
      base.v.i("RowKey='");
      base.v.i(rowKey);
      base.v.i("')");
      ai();
      am();
      ar();
      f("Content-Type", "application/atom+xml");
      // A non-empty ifMatch makes the delete conditional on that tag; otherwise "*" is sent.
      if (ifMatch.g() > 0)
      {
        f("If-Match", ifMatch.b());
      }
      else
      {
        f("If-Match", "*");
      }
      at();
      n(base.w);
      try
      {
        x(base.w.b());
      }
      catch (ibz10eg error)
      {
        ibz10hq message = new ibz10hq();
        m(message);
        if (message.d(""))
        {
          throw error;
        }
        throw new ibz10eg(601, message.b());
      }
      av();
      return result;
    }

    /// <summary>
    /// Deletes the table in tableName through /Tables('name'), so orders gives /Tables('orders').
    /// </summary>
    public int k()
    {
      int result = 0;
      ab.h("204");
      au();
      ((HttpConnection) this).e(4);
      ((HttpConnection) this).al("DELETE");
      ao();
      ValidateTableName();
      base.v.h("/Tables('");
      base.v.i(tableName.b());
      base.v.i("')");
      ai();
      am();
      ar();
      f("Content-Type", "application/atom+xml");
      at();
      n(base.w);
      try
      {
        x(base.w.b());
      }
      catch (ibz10eg error)
      {
        ibz10hq message = new ibz10hq();
        m(message);
        if (message.g() == 0)
        {
          throw error;
        }
        throw new ibz10eg(601, message.b());
      }
      av();
      return result;
    }

    /// <summary>
    /// Fetches a single entity by key. Unlike n(), it leaves the continuation markers as they are.
    /// </summary>
    public int d(string partitionKey, string rowKey)
    {
      int result = 0;
      GetEntities(partitionKey, rowKey);
      return result;
    }

    /// <summary>
    /// Lists the table's entities and sends any stored continuation markers. The markers are then
    /// cleared and refilled only from this response's headers. When the response carries none, they
    /// stay empty and the next call sends no markers.
    /// </summary>
    public int n()
    {
      int result = 0;
      GetEntities("", "");
      nextPartitionKey.j();
      nextRowKey.j();
      this.ReadContinuationHeaders();
      return result;
    }

	/// <summary>
	/// Shared by d() and n(). The three lists are cleared before the request, so a failed call
	/// leaves no earlier entities behind. A key predicate is added when either key is non-empty;
	/// with both empty, the whole table is requested and the reply is read as a feed.
	/// </summary>
	private int GetEntities(string partitionKey, string rowKey)
    {
      int result = 0;
      ibz10hq partition = new ibz10hq();
      ibz10hq row = new ibz10hq();
      ab.h("200");
      partition.h(partitionKey);
      row.h(rowKey);
      entities.Clear();
      entityProperties.Clear();
      properties.Clear();
      au();
      ((HttpConnection) this).e(4);
      ((HttpConnection) this).al("GET");
      ao();
      ValidateTableName();
      base.v.h("/");
      base.v.i(tableName.b());
      if (partition.g() > 0 || row.g() > 0)
      {
        base.v.i("(PartitionKey='");
        base.v.i(partitionKey);
        base.v.i("',");
        base.v.i("RowKey='");
        base.v.i(rowKey);
        base.v.i("')");
      }
      // Non-empty continuation markers go out with this request through g().
      if (nextPartitionKey.g() > 0)
      {
        g("NextPartitionKey", nextPartitionKey.b());
      }
      if (nextRowKey.g() > 0)
      {
        g("NextRowKey", nextRowKey.b());
      }
      ai();
      am();
      ar();
      at();
      n(base.w);
      try
      {
        ag(base.w.b());
      }
      catch (ibz10eg error)
      {
        ibz10hq message = new ibz10hq();
        m(message);
        if (message.d(""))
        {
          throw error;
        }
        throw new ibz10eg(601, message.b());
      }
      av();
      ibz10g1 xml = new ibz10g1(null, this);
      xml.e(true);
      ibz10hq response = new ibz10hq();
      response.c(bb());
      xml.s(response.b());
      // A keyed request is read from a single /entry element, and a plain list from /feed/entry
      // elements; the second argument chooses which. Kind 1 stores entities.
      ParseEntries(xml, partition.g() > 0 || row.g() > 0, 1);
      // Selecting entity 0 makes the entity getters and properties reflect the first result. On an
      // empty result, a(0) returns without error.
      a(0);
      return result;
    }

    /// <summary>
    /// Lists tables. No table name is needed, so ValidateTableName is not called. NextTableName is
    /// sent when present, then cleared and refilled from the response headers.
    /// </summary>
    public int t()
    {
      int result = 0;
      ab.h("200");
      tables.Clear();
      au();
      ((HttpConnection) this).e(4);
      ((HttpConnection) this).al("GET");
      ao();
      base.v.h("/");
      base.v.i("Tables");
      if (nextTableName.g() > 0)
      {
        g("NextTableName", nextTableName.b());
      }
      ai();
      am();
      ar();
      at();
      n(base.w);
      try
      {
        ag(base.w.b());
      }
      catch (ibz10eg error)
      {
        ibz10hq message = new ibz10hq();
        m(message);
        if (message.d(""))
        {
          throw error;
        }
        throw new ibz10eg(601, message.b());
      }
      av();
      ibz10g1 xml = new ibz10g1(null, this);
      xml.e(true);
      ibz10hq response = new ibz10hq();
      response.c(bb());
      xml.s(response.b());
      ParseEntries(xml, false, 0);
      nextTableName.j();
      this.ReadContinuationHeaders();
      return result;
    }

    /// <summary>
    /// Merges the properties list into the selected entity (mode 2). Entities must have been loaded
    /// first.
    /// </summary>
    public int r()
    {
      if (entities.a() == 0)
      {
        throw new ibz10eg(601, "There is no entity to operate. Please call GetEntity or ListEntities firstly.");
      }
      return WriteEntity(entityPartitionKey.b(), entityRowKey.b(), 2);
    }

    /// <summary>
    /// Replaces the selected entity with the properties list (mode 1), under the same precondition
    /// as r().
    /// </summary>
    public int f()
    {
      if (entities.a() == 0)
      {
        throw new ibz10eg(601, "There is no entity to operate. Please call GetEntity or ListEntities firstly.");
      }
      return WriteEntity(entityPartitionKey.b(), entityRowKey.b(), 1);
    }

    /// <summary>
    /// Inserts a new entity (mode 0) with the given keys and the current properties list. That list
    /// may still hold the properties a(int) copied from a selected entity.
    /// </summary>
    public int c(string partitionKey, string rowKey)
    {
      return WriteEntity(partitionKey, rowKey, 0);
    }

    /// <summary>
    /// Appends a property using the codes WriteEntity maps to Edm names, 0 for Edm.Binary through 7
    /// for Edm.String. A name already in the list is added again as a second entry. Returns 0 in
    /// every case.
    /// </summary>
    public int a(string name, int type, string value)
    {
      ibz10g property = new ibz10g();
      property.a(name);
      property.a(type);
      ibz10hq text = new ibz10hq();
      text.h(value);
      property.a(text.b(), text.g());
      properties.Add(property);
      return 0;
    }

    /// <summary>
    /// Mode 0 posts to /table; mode 1 sends PUT and mode 2 MERGE to
    /// /table(PartitionKey='pk',RowKey='rk'). Both keys empty is refused with 601, but a single
    /// empty key is accepted.
    /// </summary>
    private int WriteEntity(string partitionKey, string rowKey, int mode)
    {
      int result = 0;
      au();
      ((HttpConnection)this).e(4);
      if (mode == 0)
      {
        ab.h("201");
        ((HttpConnection)this).al("POST");
      }
      else if (mode == 1)
      {
        ab.h("204");
        ((HttpConnection)this).al("PUT");
      }
      else if (mode == 2)
      {
        ab.h("204");
        ((HttpConnection)this).al("MERGE");
      }
      ibz10hq partition = new ibz10hq();
      ibz10hq row = new ibz10hq();
      ao();
      ValidateTableName();
      partition.h(partitionKey);
      row.h(rowKey);
      if (partition.g() == 0 && row.g() == 0)
      {
        throw new ibz10eg(601, "The PartitionKey and RowKey you provided are invalid.");
      }
      base.v.h("/");
      base.v.i(tableName.b());
      if (mode == 1 || mode == 2)
      {
        base.v.i("(PartitionKey='");
        base.v.i(partitionKey);
        base.v.i("',");
        base.v.i("RowKey='");
        base.v.i(rowKey);
        base.v.i("')");
      }
      ibz10hq body = new ibz10hq();
      body.i("<?xml version=\"1.0\"?>");
      body.i("<entry xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns=\"http://www.w3.org/2005/Atom\">");
      body.i("<title />");
      body.i("<updated>");
      ibz10hq updated = new ibz10hq();
      FormatTimestamp(updated);
      body.i(updated.b());
      body.i("</updated>");
      body.i("<author><name/></author>");
      // An insert sends an empty id; replace and merge put base.w's text into the id element.
      if (mode == 0)
      {
        body.i("<id />");
      }
      else
      {
        body.i("<id>");
        body.i(base.w.b());
        body.i("</id>");
      }
      body.i("<content type=\"application/xml\">");
      body.i("<properties xmlns=\"http://schemas.microsoft.com/ado/2007/08/dataservices/metadata\">");
      body.i("<d:RowKey xmlns:d=\"http://schemas.microsoft.com/ado/2007/08/dataservices\">");
      // SecurityElement.Escape turns <, >, &, quote and apostrophe into XML entities, so key and
      // value text stays character data inside its element.
      body.i(System.Security.SecurityElement.Escape(rowKey));
      body.i("</d:RowKey>");
      body.i("<d:PartitionKey xmlns:d=\"http://schemas.microsoft.com/ado/2007/08/dataservices\">");
      body.i(System.Security.SecurityElement.Escape(partitionKey));
      body.i("</d:PartitionKey>");
      ibz10hq typeName = new ibz10hq();
      for (int propertyIndex = 0; propertyIndex < properties.a(); propertyIndex++)
      {
        ibz10g property = (ibz10g) properties.d(propertyIndex);
        body.i("<d:");
        body.i(property.c());
        // For example, type 5 yields m:type="Edm.Int32" on the property element.
        switch (property.a())
        {
        case 0:
          typeName.h("Edm.Binary");
          break;
        case 1:
          typeName.h("Edm.Boolean");
          break;
        case 2:
          typeName.h("Edm.DateTime");
          break;
        case 3:
          typeName.h("Edm.Double");
          break;
        case 4:
          typeName.h("Edm.Guid");
          break;
        case 5:
          typeName.h("Edm.Int32");
          break;
        case 6:
          typeName.h("Edm.Int64");
          break;
        case 7:
          typeName.h("Edm.String");
          break;
        }
        if (typeName.g() > 0)
        {
          body.i(" m:type=\"");
          body.i(typeName.b());
          body.i("\" xmlns:m=\"http://schemas.microsoft.com/ado/2007/08/dataservices/metadata\"");
        }
        body.i(" xmlns:d=\"http://schemas.microsoft.com/ado/2007/08/dataservices\">");
        body.e(System.Security.SecurityElement.Escape(property.b()));
        body.i("</d:");
        body.i(property.c());
        body.i(">");
      }
      body.i("</properties>");
      body.i("</content>");
      body.i("</entry>");
      b(body.e());
      ai();
      am();
      ar();
      ibz10hq length = new ibz10hq();
      length.e(body.g());
      f("Content-Length", length.b());
      f("Content-Type", "application/atom+xml");
      // Only replace and merge are conditional; an insert sends no If-Match header.
      if (mode != 0)
      {
        if (ifMatch.g() > 0)
          f("If-Match", ifMatch.b());
        else
          f("If-Match", "*");
      }
      at();
      n(base.w);
      try
      {
        ah(base.w.b());
      }
      catch (ibz10eg error)
      {
        ibz10hq message = new ibz10hq();
        m(message);
        if (message.d(""))
        {
          throw error;
        }
        throw new ibz10eg(601, message.b());
      }
      av();
      return result;
    }

    /// <summary>
    /// Returns the field itself, so a caller's changes are seen by later writes and are lost when
    /// a(int) or GetEntities clears the list.
    /// </summary>
    public nsoftware.core.j2cs.ibz10i y()
    {
        return properties;
    }

    public nsoftware.core.j2cs.ibz10i z()
    {
        return tables;
    }

    /// <summary>
    /// Looks up path+child, such as /feed/entry[1]/id. Lookup errors are swallowed and 0 is
    /// returned in every case, so a missing element shows only in result.
    /// </summary>
    private int ReadXPathValue(ibz10hq result, ibz10g1 xml, string path, string child)
    {
      ibz10hq fullPath = new ibz10hq();
      int status = 0;
      result.j();
      fullPath.h(path);
      fullPath.i(child);
      try
      {
        xml.o(fullPath.b());
        result.h(xml.y());
      }
      catch (ibz10eg )
      {
      }
      return status;
    }

    private int ParseEntries(ibz10g1 xml, bool singleEntry, int kind)
    {
      int result = 0;
      bool found = true;
      ibz10hq path = new ibz10hq();
      int entryNumber = 1;
      // Entries are visited by 1-based position. With two entries, entry[1] and entry[2] are read,
      // and the failed lookup of entry[3] ends the loop. A keyed response is read once from
      // /entry.
      do
      {
        if (!singleEntry)
        {
          path.h("/feed/entry[");
          path.e(entryNumber);
          path.i("]");
        }
        else
        {
          path.h("/entry");
        }
        ibz10eg lastError;
        try
        {
          xml.o(path.b());
        }
        catch (ibz10eg error)
        {
          lastError = error;
          found = false;
          result = 0;
        }
        // found becomes false only in the catch above, so the first missing entry stops the loop.
        if (found)
        {
          string partitionKey = "";
          string rowKey = "";
          ibz10hq key = new ibz10hq();
          ibz10hq id = new ibz10hq();
          ReadXPathValue(id, xml, path.b(), "/id");
          ibz10hq updated = new ibz10hq();
          ReadXPathValue(updated, xml, path.b(), "/updated");
          ibz10hq etag = new ibz10hq();
          ReadXPathAttribute(etag, xml, path.b(), "", "etag");
          // From here, path names the properties element; ReadXPathAttribute below uses it as its
          // base.
          path.i("/content/m:properties");
          try
          {
            xml.o(path.b());
          }
          catch (ibz10eg error)
          {
            lastError = error;
            // A missing content/m:properties aborts the parse with 601. Entries read before it
            // stay stored and their events have already fired.
            throw new ibz10eg(601, "Interrupted response xml.");
          }
          ibz10g0 propertySet = new ibz10g0();
          ibz10hq propertyName = new ibz10hq();
          ibz10hq propertyType = new ibz10hq();
          int childCount = xml.r();
          string name = "";
          for (int childIndex = 0; childIndex < childCount; childIndex++)
          {
            ibz10ei element = (ibz10ei) xml.p().d(childIndex);
            // The keys and the table name are taken out separately; every other child becomes a
            // property.
            if (element.g().Equals("d:PartitionKey"))
            {
              partitionKey = element.c();
            }
            else if (element.g().Equals("d:RowKey"))
            {
              rowKey = element.c();
            }
            else if (element.g().Equals("d:TableName"))
            {
              name = element.c();
            }
            else
            {
              ibz10g property = new ibz10g();
              propertyName.h(element.g());
              propertyName.b(2);
              // Children whose name after propertyName.b(2) matches "timestamp" are skipped and
              // never enter the property set.
              if (propertyName.j("timestamp"))
              {
                continue;
              }
              property.a(propertyName.b());
              ReadXPathAttribute(propertyType, xml, path.b(), element.g(), "type");
              ibz10hq text = new ibz10hq();
              text.h(propertyType.b());
              if (text.d("Edm.Binary"))
              {
                property.a(0);
              }
              else if (text.d("Edm.Boolean"))
              {
                property.a(1);
              }
              else if (text.d("Edm.DateTime"))
              {
                property.a(2);
              }
              else if (text.d("Edm.Double"))
              {
                property.a(3);
              }
              else if (text.d("Edm.Guid"))
              {
                property.a(4);
              }
              else if (text.d("Edm.Int32"))
              {
                property.a(5);
              }
              else if (text.d("Edm.Int64"))
              {
                property.a(6);
              }
              else
              {
                property.a(7);
              }
              text.h(element.c());
              property.a(text.b(), text.g());
              propertySet.a().Add(property);
            }
          }
          // Kind 0 records a table and fires FireTable, and the property set built above is
          // discarded. Kind 1 records an entity and keeps its property set under the
          // PartitionKey_RowKey key.
          if (kind == 0)
          {
            ibz10fx table = new ibz10fx();
            ibz10hq timestamp = new ibz10hq();
            table.a(name);
            table.b(id.b());
            c(timestamp, updated.b());
            table.c(timestamp.b());
            tables.Add(table);
            FireTable(table.c(), table.b(), table.a());
          }
          else if (kind == 1)
          {
            ibz10d5 entity = new ibz10d5();
            ibz10hq timestamp = new ibz10hq();
            entity.c(id.b());
            c(timestamp, updated.b());
            entity.d(timestamp.b());
            entity.a(etag.b());
            entity.b(partitionKey);
            entity.e(rowKey);
            entities.Add(entity);
            FireEntity(entity.b(), entity.e(), entity.c(), entity.d());
            key.h(partitionKey);
            key.i("_");
            key.i(rowKey);
            propertySet.a(key.b());
            entityProperties.Add(propertySet);
          }
          entryNumber++;
        }
      } while (found && !singleEntry);
      return result;
    }

    /// <summary>
    /// With an empty child, the attributes of the node at path are searched, as for the entry's
    /// etag; otherwise those of path/child are searched. Returns 601 if the node cannot be
    /// selected, otherwise 0, even when no attribute matches.
    /// </summary>
    private int ReadXPathAttribute(ibz10hq result, ibz10g1 xml, string path, string child, string attribute)
    {
      result.j();
      int status = 0;
      ibz10hq fullPath = new ibz10hq();
      fullPath.h(child);
      if (fullPath.g() > 0)
      {
        fullPath.h(path);
        fullPath.i("/");
        fullPath.i(child);
      }
      else
      {
        fullPath.h(path);
      }
      try
      {
        xml.o(fullPath.b());
      }
      catch (ibz10eg )
      {
        return 601;
      }
      for (int i = 0; i < xml.rw.a(); i++)
      {
        // The first attribute whose name equals attribute supplies the value.
        if (xml.c(i).Equals(attribute))
        {
          result.h(xml.e(i));
          break;
        }
      }
      // Selecting path again lets ParseEntries go on reading the properties element's children.
      // The early 601 return skips this step.
      xml.o(path);
      return status;
    }

    /// <summary>
    /// Rules: non-empty, 3 to 63 characters, no leading digit, ASCII letters and digits only. "ab"
    /// fails the length rule, "1abc" the digit rule and "my-table" the character rule, each with
    /// 604.
    /// </summary>
    private void ValidateTableName()
    {
      if (tableName.g() == 0)
      {
        throw new ibz10eg(604, "Table name is not set.");
      }
      if (tableName.g() < 3 || tableName.g() > 63)
      {
        throw new ibz10eg(604, "Table names must be from 3 through 63 characters long.");
      }
      if (tableName.c(0) >= '0' && tableName.c(0) <= '9')
      {
        throw new ibz10eg(604, "A table name may not begin with a numeric character.");
      }
      for (int i = 0; i < tableName.g(); i++)
      {
        if (!IsAlphanumeric(tableName.c(i)))
        {
          throw new ibz10eg(604, "Table names may contain only alphanumeric characters.");
        }
      }
    }

    private bool IsAlphanumeric(char character)
    {
      // ASCII ranges only, so a letter such as é counts as invalid.
      bool result = (character >= 'A' && character <= 'Z') || (character >= 'a' && character <= 'z') || (character >= '0' && character <= '9');
      return result;
    }

    /// <summary>
    /// Current UTC time with five fractional digits, formatted with the invariant culture so local
    /// settings cannot change it. T and Z are copied literally.
    /// </summary>
    private void FormatTimestamp(ibz10hq result)
    {
      System.DateTime now = System.DateTime.UtcNow;
      result.h(now.ToString("yyyy-MM-ddTHH:mm:ss.fffffZ", System.Globalization.CultureInfo.InvariantCulture));
    }

    /// <summary>
    /// Walks the header text line by line. The colon's position separates name from value, and only
    /// the three continuation header names are kept; other headers are ignored.
    /// </summary>
    private void ReadContinuationHeaders()
    {
      ibz10as headers = new ibz10as(b3(), "\r\n");
      ibz10hq headerValue = new ibz10hq();
      ibz10hq headerName = new ibz10hq();
      int colon = -1;
      while (headers.e())
      {
        headerValue.h(headers.c());
        headerValue.i();
        headerName.h(headerValue.b());
        headerName.i();
        colon = headerName.b(':');
        headerName.a(0, colon);
        headerValue.d(colon + 1);
        headerValue.f();
        if (headerName.d("x-ms-continuation-NextTableName"))
        {
          nextTableName.h(headerValue.b());
        }
        else if (headerName.d("x-ms-continuation-NextPartitionKey"))
        {
          nextPartitionKey.h(headerValue.b());
        }
        else if (headerName.d("x-ms-continuation-NextRowKey"))
        {
          nextRowKey.h(headerValue.b());
        }
      }
    }

    /// <summary>
    /// Linear search; the first set for which i() returns 0 wins. -1 means the entity has no stored
    /// property set.
    /// </summary>
    private int FindEntityProperties(string key)
    {
      int result = -1;
      for (int index = 0; index < entityProperties.a(); index++)
      {
        ibz10g0 propertySet = (ibz10g0) entityProperties.d(index);
        if (i(key, propertySet.b()) == 0)
        {
          result = index;
          break;
        }
      }
      return result;
    }

    /// <summary>
    /// Events are raised only when ahm is set.
    /// </summary>
    private void FireTable(string timestamp, string id, string name)
    {
      if (ahm != null)
      {
		  ahm.a(timestamp, id, name);
      }
    }

    private void FireEntity(string partitionKey, string rowKey, string id, string timestamp)
    {
      if (ahm != null)
        ahm.a(partitionKey, rowKey, id, timestamp);
    }
    
    /// <summary>
    /// Event hooks forward to ahm when it is set. b3, b4, b5, c1 and b6 skip their base, while b7,
    /// b8, b9, ca and cb run the base first.
    /// </summary>
    public override void b3(int code, string text)
    {
      if (ahm != null)
      {
        ahm.a(code, text);
      }
    }

    public override void b4(int code, string text)
    {
      if (ahm != null)
      {
        ahm.b(code, text);
      }
    }

    public override void b5(int code)
    {
      if (ahm != null)
      {
        ahm.b(code);
      }
    }

    public override void c1(int code, string text)
    {
      if (ahm != null)
      {
        ahm.c(code, text);
      }
    }

    public override void b6(string name, string value)
    {
      if (ahm != null)
      {
        ahm.a(name, value);
      }
    }

    public override void b7(int code)
    {
      base.b7(code);
      if (ahm != null)
      {
        ahm.a(code);
      }
    }

    public override void b8(int direction, long bytesTransferred, int percentDone, byte[] text)
    {
      base.b8(direction, bytesTransferred, percentDone, text);
      if (ahm != null)
      {
        ahm.a(direction, bytesTransferred, percentDone, text);
      }
    }

    public override void b9(string text, int code, string description)
    {
      base.b9(text, code, description);
      if (ahm != null)
      {
        ahm.a(text, code, description);
      }
    }

    public override void ca(string text)
    {
      base.ca(text);
      if (ahm != null)
      {
        ahm.a(text);
      }
    }

    public override void cb(byte[] certificate, string subject, string issuer, string status, bool[] accept)
    {
      base.cb(certificate, subject, issuer, status, accept);
      if (ahm != null)
      {
        ahm.a(certificate, subject, issuer, status, accept);
      }
    }
  }
}
