/*
 * Models one element of a tree: each node holds a parent link, a doubly linked list of children
 * with first and last pointers and a count, plus attribute and namespace lists and a text buffer.
 * AddChild builds the tree, and Select resolves a path one step at a time, matching a step against
 * child names (with a prefix resolved through LookupNamespace) and an optional predicate, then
 * recursing from the node found while path.c() is true. Namespace lookup and GetPath both climb
 * the parent chain, so a node's answers depend on its ancestors.
 */
using System;
using nsoftware.core.j2cs;
namespace nsoftware.core
{
	internal class ElementNode : ibz10fs
	{
		// parent node or null if root
		private ElementNode parent;
		private ElementNode previousSibling, nextSibling, firstChild, lastChild;
		// namespace declarations
		internal j2cs.ibz10i namespaces;
		// attributes
		internal j2cs.ibz10i attributes;
		internal int mode;
		internal int marker, position, counter;
		// count of number of children
		private int childCount;
		/// <summary>
		/// The public constructors set this to true because they build their own NodeName; the
		/// internal constructor sets it to false because it keeps the name it is given.
		/// </summary>
		private bool ownsName;
		private NodeName name;
		internal j2cs.ibz10c text = new j2cs.ibz10c(16);
		public ElementNode()
		{
			namespaces = new j2cs.ibz10i();
			attributes = new j2cs.ibz10i();
			name = new NodeName();
			ownsName = true;
		}
		public ElementNode(ElementNode parent, string namespaceUri, string qualifiedName, string prefix, string localName, j2cs.ibz10i attributes, j2cs.ibz10i namespaces, int mode, int position)
		{
			this.parent = parent;
			name = new NodeName(prefix, localName, namespaceUri, qualifiedName);
			ownsName = true;
			this.attributes = attributes;
			this.namespaces = namespaces;
			this.mode = mode;
			this.position = position;
		}
		/// <summary>
		/// The given NodeName is stored by reference, so nodes built this way share that name
		/// object with the caller.
		/// </summary>
		internal ElementNode(ElementNode parent, NodeName name, j2cs.ibz10i attributes, j2cs.ibz10i namespaces, int mode, int position)
		{
			this.parent = parent;
			this.name = name;
			ownsName = false;
			this.attributes = attributes;
			this.namespaces = namespaces;
			this.mode = mode;
			this.position = position;
		}
		public string GetQualifiedName()
		{
			return name.qualifiedName;
		}
		public string GetNamespaceUri()
		{
			return name.namespaceUri;
		}
		public string GetPrefix()
		{
			return name.prefix;
		}
		/// <summary>
		/// Builds the path from the root down; for example, a child "b" under a root "a" gives
		/// "/a/b".
		/// </summary>
		public string GetPath()
		{
			string path = "";
			if (parent != null)
			{
				path = parent.GetPath();
			}
			return path + "/" + GetQualifiedName();
		}
		public int GetChildCount()
		{
			return childCount;
		}
		public ElementNode GetParent()
		{
			return parent;
		}
		public int CountChildren()
		{
			return childCount;
		}
		public j2cs.ibz10i GetChildren()
		{
			j2cs.ibz10i children = new j2cs.ibz10i(childCount);
			ElementNode child = firstChild;
			while (child != null)
			{
				children.Add(child);
				child = child.nextSibling;
			}
			return children;
		}
		/// <summary>
		/// A declaration matches when either its prefix or its URI equals the argument; if none
		/// matches here, the parents are searched, and "" comes back when no ancestor declares it.
		/// </summary>
		public string LookupNamespace(string prefix)
		{
			NamespaceDecl decl;
			int index = 0;
			while (index < namespaces.a())
			{
				decl = (NamespaceDecl) namespaces.d(index);
				if (decl.GetPrefix().Equals(prefix) || decl.GetUri().Equals(prefix))
				{
					return decl.GetUri();
				}
				index++;
			}
			return parent != null ? parent.LookupNamespace(prefix) : "";
		}
		public ElementNode Select(j2cs.ibz10b path, bool matchSelf)
		{
			ElementNode found = null;
			string step = path.b();
			int pos, end;
			string predicate, uri, attrName, attrValue;
			char quote;
			string offsetText;
			if (step.Equals("."))
			{
				found = this;
			}
			else if (step.Equals(".."))
			{
				found = parent;
			}
			else
			{
				pos = 0;
				end = 0;
				predicate = "";
				// A step such as "item[2]" is split into step "item" and predicate "2" before any
				// matching.
				if ((pos = step.IndexOf("[")) > -1)
				{
					end = step.IndexOf("]", pos);
					predicate = ibz10cn.a(step, pos + 1, end).Trim();
					step = ibz10cn.a(step, 0, pos).Trim();
				}
				// A prefixed step such as "ns:item", with ns bound to "urn:x", becomes
				// "urn:x/item"; an unbound prefix makes the whole selection return null.
				if ((pos = step.IndexOf(":")) != -1)
				{
					uri = LookupNamespace(ibz10cn.a(step, 0, pos).Trim());
					if (uri.Length == 0)
					{
						return null;
					}
					if (!uri.EndsWith("/"))
					{
						uri += "/";
					}
					step = uri + ibz10cn.a(step, pos + 1).Trim();
				}
				// With matchSelf set, this node itself must match the step, otherwise the
				// selection fails.
				if (step.Length > 0 && matchSelf && !Matches(step))
				{
					return null;
				}
				if (predicate.Length > 0 && firstChild != null)
				{
					// The position is 1-based and counts only children matching the step:
					// "item[2]" gives the second "item" child. It is first checked against the
					// total child count, and too few matches leaves found null. With matchSelf,
					// only [1] can pass.
					if (IsNumber(predicate))
					{
						pos = ToNumber(predicate);
						if (pos < 1 || pos > childCount)
						{
							return null;
						}
						if (!matchSelf)
						{
							found = firstChild;
							while (found != null)
							{
								if (found.Matches(step))
								{
									pos--;
								}
								if (pos == 0)
								{
									break;
								}
								found = found.nextSibling;
							}
						}
						else if (pos != 1)
						{
							return null;
						}
					}
					else if (predicate.StartsWith("@"))
					{
						attrName = "";
						attrValue = "";
						// "@id='5'" yields name "id" and value "5", with repeated quote characters
						// stripped from both ends; "@id" without '=' passes a null value, so only
						// the attribute's presence is tested.
						if ((pos = predicate.IndexOf("=", 1)) > 1)
						{
							attrName = ibz10cn.a(predicate, 1, pos).Trim();
							pos++;
							end = predicate.Length - 1;
							quote = predicate[end];
							if (quote == '"' || quote == '\'')
							{
								while (predicate[pos] == quote)
								{
									pos++;
								}
							}
							quote = predicate[end];
							if (quote == '"' || quote == '\'')
							{
								while (predicate[end] == quote)
								{
									end--;
								}
							}
							attrValue = ibz10cn.a(predicate, pos, end + 1).Trim();
						}
						else
						{
							attrName = ibz10cn.a(predicate, 1).Trim();
							attrValue = null;
						}
						if (!matchSelf)
						{
							found = firstChild;
							while (found != null)
							{
								if (found.Matches(step) && found.HasAttribute(attrName, attrValue))
								{
									break;
								}
								found = found.nextSibling;
							}
						}
						else if (!this.HasAttribute(attrName, attrValue))
						{
							return null;
						}
					}
					else if (predicate.StartsWith("last()"))
					{
						end = 0;
						if ((pos = predicate.IndexOf("-")) > -1)
						{
							offsetText = ibz10cn.a(predicate, pos + 1).Trim();
							if (IsNumber(offsetText))
							{
								end = ToNumber(offsetText);
							}
							else
							{
								return null;
							}
						}
						found = lastChild;
						while (found != null)
						{
							if (found.Matches(step))
							{
								if (end == 0)
								{
									break;
								}
								end--;
							}
							found = found.previousSibling;
						}
					}
					else
					{
						// Any other predicate form makes the selection fail.
						return null;
					}
				}
				else if (!matchSelf)
				{
					found = firstChild;
					while (found != null && !found.Matches(step))
					{
						found = found.nextSibling;
					}
				}
			}
			// With matchSelf, the result is this node itself, so the first step checks this node
			// and later steps search its children.
			if (matchSelf)
			{
				found = this;
			}
			// Later steps always run with matchSelf false, so they search the children of the node
			// just found.
			if (path.c() && found != null)
			{
				return found.Select(path, false);
			}
			return found;
		}
		public bool Matches(string qname)
		{
			// An empty name or "*" matches any node; other names are compared by NodeName.
			if (qname.Length == 0 ? false : !qname.Equals("*"))
			{
				return name.Matches(qname);
			}
			return true;
		}
		private static bool IsNumber(string s)
		{
			int i = 0;
			while (i < s.Length)
			{
				if (!char.IsDigit(s[i]))
				{
					return false;
				}
				i++;
			}
			return true;
		}
		private static int ToNumber(string s)
		{
			int result = 0;
			int i = 0;
			while (i < s.Length)
			{
				// Each character adds its digit value, for example "42" gives 4 * 10 + 2 = 42.
				result = result * 10 + (s[i] - 48);
				i++;
			}
			return result;
		}
		/// <summary>
		/// For "x:id", only attributes whose prefix is "x" are checked; an unprefixed name matches
		/// whatever prefix an attribute has, and a null value accepts any value.
		/// </summary>
		public bool HasAttribute(string attrName, string attrValue)
		{
			string attrPrefix = "";
			int colon = attrName.IndexOf(":");
			if (colon >= 0)
			{
				attrPrefix = ibz10cn.a(attrName, 0, colon);
				attrName = ibz10cn.a(attrName, colon + 1);
			}
			int index = 0;
			while (index < attributes.a())
			{
				NodeAttribute attr = (NodeAttribute) attributes.b(index);
				if (!(attrPrefix.Length > 0 && !attr.GetPrefix().Equals(attrPrefix)))
				{
					if (attr.GetName().Equals(attrName) && (attrValue == null || attr.GetValue().Equals(attrValue)))
					{
						return true;
					}
				}
				index++;
			}
			return false;
		}
		public void AddChild(ElementNode child)
		{
			child.parent = this;
			this.InsertAfter(lastChild, child);
		}
		/// <summary>
		/// The count goes up before linking. When the list is empty or previous is null, the node
		/// is put at the front instead.
		/// </summary>
		private void InsertAfter(ElementNode previous, ElementNode node)
		{
			childCount++;
			ElementNode next;
			if (!(firstChild != null && lastChild != null && previous != null))
			{
				this.AddFirst(node);
			}
			else
			{
				next = previous.nextSibling;
				previous.nextSibling = node;
				node.previousSibling = previous;
				node.nextSibling = next;
				if (next == null)
				{
					lastChild = node;
				}
			}
		}
		private void AddFirst(ElementNode node)
		{
			if (firstChild == null)
			{
				firstChild = lastChild = node;
				node.nextSibling = null;
				node.previousSibling = null;
			}
			else
			{
				node.nextSibling = firstChild;
				firstChild.previousSibling = node;
				firstChild = node;
			}
		}
		/// <summary>
		/// The index is zero-based; an index past the end returns null.
		/// </summary>
		public ElementNode GetChild(int index)
		{
			ElementNode child = firstChild;
			while (index-- > 0 && child != null)
			{
				child = child.nextSibling;
			}
			return child;
		}
		public string GetText()
		{
			return text.a();
		}
		public void SetText(string value)
		{
			text.a(0);
			text.a(value);
		}
		/// <summary>
		/// MemberwiseClone makes a shallow copy, so the clone shares its parent, sibling and child
		/// links, its attribute and namespace lists and its text buffer with the original.
		/// </summary>
		public override object Clone()
		{
			return MemberwiseClone();
		}
	}
}
