/*
 * Builds a tree of named nodes, each keeping its parent, a doubly linked list of children from
 * firstChild to lastChild, and a childCount that grows with every AddChild. Select resolves one
 * path step per call, whether ".", "..", a name or "*", with an optional numeric or last()
 * predicate, and recurses into the node found. A node's index is set only when a predicate selects
 * it, and GetPath shows it for unnamed nodes.
 */
using System;
using nsoftware.core.j2cs;
namespace nsoftware.core
{
	internal class SimpleNode : ibz10fs
	{
		// parent node or null if root
		private SimpleNode parent;
		private SimpleNode previousSibling, nextSibling, firstChild, lastChild;
		internal int kind, extra;
		internal j2cs.ibz10c text = new j2cs.ibz10c();
		private int childCount = 0;
		private string name = ibz10hj.hd;
		// index of the node within its siblings, set on selection
		private int index = 0;
		public SimpleNode(SimpleNode parent, int kind) : this(parent, ibz10hj.hd, kind)
		{
		}
		public SimpleNode(SimpleNode parent, string name, int kind)
		{
			this.name = name;
			this.parent = parent;
			this.kind = kind;
		}
		public string GetName()
		{
			return name;
		}
		public void SetName(string value)
		{
			name = value;
		}
		private string GetDisplayName()
		{
			// Unnamed nodes print as their bracketed index, e.g. "[2]", which stays 0 until Select
			// sets it.
			if (name.Length > 0)
			{
				return name;
			}
			else
			{
				return "[" + index + "]";
			}
		}
		/// <summary>
		/// Recurses up to the root, so a root named "a" with an unnamed child selected as [2] gives
		/// "/a/[2]".
		/// </summary>
		public string GetPath()
		{
			string path = "";
			if (parent != null)
			{
				path = parent.GetPath();
			}
			return path + "/" + this.GetDisplayName();
		}
		// null for root
		public SimpleNode GetParent()
		{
			return parent;
		}
		/// <summary>
		/// Returns detached copies carrying only name, kind and text, with a null parent and no
		/// children of their own, so changing them leaves this tree untouched.
		/// </summary>
		public j2cs.ibz10i GetChildren()
		{
			j2cs.ibz10i children = new j2cs.ibz10i(childCount);
			SimpleNode child = firstChild;
			while (child != null)
			{
				SimpleNode copy = new SimpleNode(null, child.name, child.kind);
				copy.SetText(child.GetText());
				children.Add(copy);
				child = child.nextSibling;
			}
			return children;
		}
		public SimpleNode Select(j2cs.ibz10b path, bool matchSelf)
		{
			SimpleNode found = null;
			string step = path.b();
			int pos, end;
			string predicate, offsetText;
			int position;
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
				if ((pos = step.IndexOf("[")) > -1)
				{
					end = step.IndexOf("]", pos);
					predicate = ibz10cn.a(step, pos + 1, end).Trim();
					step = ibz10cn.a(step, 0, pos).Trim();
				}
				// Predicates are applied only when this node has children; otherwise the plain
				// scan runs and finds nothing.
				if (predicate.Length > 0 && firstChild != null)
				{
					if (IsNumber(predicate))
					{
						pos = ToNumber(predicate);
						// The range check counts all children, not only those matching the step.
						if (pos < 1 || pos > childCount)
						{
							return null;
						}
						if (!matchSelf)
						{
							// Counts down once per matching child, so "a[2]" over children a, b, a
							// stops on the third child; too few matches leave found null.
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
							if (found != null)
							{
								// index records the predicate number, not the child's position
								// among all siblings.
								found.index = ToNumber(predicate);
							}
						}
						else if (pos != 1)
						{
							// When matching this node itself, only position 1 can succeed.
							return null;
						}
					}
					else if (predicate.StartsWith("last()"))
					{
						end = 0;
						// An optional "-n" skips n matching children counting back from the last;
						// "last()-" with nothing after it reads as 0, since IsNumber accepts an
						// empty string.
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
						// position is childCount minus the offset, so "a[last()-1]" over a, b, a
						// selects the first child but gives it index 2.
						position = found.parent.childCount - end;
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
						if (found != null)
						{
							found.index = position;
						}
					}
					else
					{
						// Any other predicate form selects nothing.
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
			// With matchSelf, a matching step makes this node the result, replacing any earlier
			// result.
			if (matchSelf && Matches(step))
			{
				found = this;
			}
			// While path.c() holds and a node was found, selection continues from that node with
			// matchSelf off.
			if (path.c() && found != null)
			{
				return found.Select(path, false);
			}
			return found;
		}
		public bool Matches(string value)
		{
			// An empty pattern or "*" matches every node; anything else goes through the name
			// check.
			if (value.Length == 0 ? false : !value.Equals("*"))
			{
				return ibz10cn.c(name, value);
			}
			return true;
		}
		private static bool IsNumber(string s)
		{
			// Accepts digit characters only, and returns true for an empty string.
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
				// Expects IsNumber to have passed; each digit shifts the total by ten, so "42"
				// gives 4*10+2.
				result = result * 10 + (s[i] - 48);
				i++;
			}
			return result;
		}
		public void AddChild(SimpleNode child)
		{
			child.parent = this;
			this.InsertAfter(lastChild, child);
		}
		private void InsertAfter(SimpleNode previous, SimpleNode node)
		{
			// childCount rises before linking, so AddFirst never adjusts it.
			childCount++;
			SimpleNode next;
			// An empty list or a null previous sends the node to the front.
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
				// Linking after the old tail makes the node the new lastChild.
				if (next == null)
				{
					lastChild = node;
				}
			}
		}
		private void AddFirst(SimpleNode node)
		{
			// A first child becomes both ends of the list, with its sibling links cleared.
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
		/// Shallow copy: the clone shares parent, sibling and child links and the same text object.
		/// </summary>
		public override object Clone()
		{
			return MemberwiseClone();
		}
	}
}
