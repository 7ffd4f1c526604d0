/*
 * Names a node by local name, prefix, namespace URI and qualified name, and tests a given string
 * against three of those forms.
 */
using System;
using nsoftware.core.j2cs;
namespace nsoftware.core
{
	internal class NodeName
	{
		public string localName;
		public string prefix;
		public string namespaceUri;
		public string qualifiedName;
		public NodeName()
		{
			localName = "";
			prefix = "";
			namespaceUri = "";
			qualifiedName = "";
		}
		public NodeName(string name)
		{
			localName = name;
			prefix = "";
			namespaceUri = "";
			qualifiedName = name;
		}
		public NodeName(string prefix, string localName, string namespaceUri, string qualifiedName)
		{
			this.localName = localName;
			this.prefix = prefix;
			this.namespaceUri = namespaceUri;
			this.qualifiedName = qualifiedName;
		}
		/// <summary>
		/// Joins URI and local name with one slash unless the URI is empty or already ends in one,
		/// so "ns" and "item" give "ns/item".
		/// </summary>
		public string ExpandedName()
		{
			string expanded = localName;
			if (!(namespaceUri.Length <= 0 ? true : namespaceUri.EndsWith("/")))
			{
				expanded = "/" + expanded;
			}
			expanded = namespaceUri + expanded;
			return expanded;
		}
		public bool Matches(string name)
		{
			// True if the helper check holds for the qualified or local name against name, or for
			// name against the expanded form.
			return !(!ibz10cn.c(qualifiedName, name) && !ibz10cn.c(localName, name)) || ibz10cn.c(name, ExpandedName());
		}
	}
}
