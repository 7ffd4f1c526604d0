/*
 * Parses raw header text into a collection of name/value entries and finds an entry by name. Parse
 * splits the text at CRLF, joins lines that start with a space or tab onto the line before, and
 * splits each joined line at its first colon. Find returns the first entry for which b(name) is
 * true, or null.
 */
using System;
using nsoftware.core.j2cs;

namespace nsoftware.core 
{
internal class HeaderParser
{
  private static bool IsWhitespace(char ch)
  {
    return ch == ' ' || ch == '\t';
  }
  internal static string GetName(String line)
  {
    // A line that is empty or starts with a space or tab has no name.
    if ((line == null || line.Length == 0) || IsWhitespace(line[0]))
    {
      return "";
    }
    int c = line.IndexOf(':');
    // With no colon, the whole line is taken as the name.
    if (c == -1)
    {
      c = line.Length;
    }
    return ibz10cn.a(line, 0, c);
  }
  internal static string GetValue(String line)
  {
    if ((line == null || line.Length==0) || IsWhitespace(line[0]))
    {
      return ibz10cn.a(line, 0);
    }
    // ": " is matched first, so both characters are skipped; a line with no colon gives an empty
    // value.
    int c = line.IndexOf(": ");
    if (c != -1)
    {
      return ibz10cn.a(line, c + 2);
    }
    else
    {
      c = line.IndexOf(':');
      return c == -1 ? "" : ibz10cn.a(line, c + 1);
    }
  }
  public static void Parse(ibz10i headers, String text)
  {
    // The collection is cleared first, so null or empty text leaves it empty.
    headers.Clear();
    if (text == null || text.Length == 0)
    {
      return;
    }
    int length = text.Length;
    int i = 0;
    while (i < length)
    {
      String str = "";
      int num;
      while (i < length)
      {
        num = text.IndexOf("\r\n", i);
        if (num == -1)
        {
          int num2 = i;
          i = length;
          str += ibz10cn.a(text, num2);
          break;
        }
        str += ibz10cn.a(text, i, num);
        i = num + 2;
        // If the next line starts with a space or tab, it continues this header: "A: 1\r\n 2" is
        // read as one header.
        if (i == length || !IsWhitespace(text[i]))
        {
          break;
        }
        str += ibz10a3.hm;
      }
      if (str.Length == 0)
      {
        continue;
      }
      num = str.IndexOf(':');
      // Lines with no colon are dropped.
      if (num < 0)
      {
        continue;
      }
      else
      {
        String name = ibz10cn.a(str, 0, num++).Trim();
        while (num < str.Length && IsWhitespace(str[num]))
        {
          num++;
        }
        String value = ibz10cn.a(str, num).Trim();
        // An empty name, as in ": x", passes the value to the entry that headers.c() returns
        // instead of adding a new one.
        if (name.Length == 0)
        {
          ((ibz10gl)headers.c()).d(value);
        }
        else
        {
          headers.a((object)new ibz10gl(name, value));
        }
      }
    }
  }
  public static ibz10gl Find(ibz10i headers, String name)
  {
    if (headers == null)
    {
      return null;
    }
    for (int i = 0; i < headers.a(); i++)
    {
      ibz10gl header = (ibz10gl)headers.b(i);
      if (header.b(name))
      {
        return header;
      }
    }
    return null;
  }
}

}
