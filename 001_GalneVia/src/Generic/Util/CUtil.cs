/*
 * Provides static helpers for parsing and converting text, reading and writing files and building
 * directory trees, plus a small list wrapper. CString's splitting methods rest on ParseString1,
 * which cuts a string at the first occurrence of a token; methods that split into lists append one
 * extra token so that the last piece is also collected. CIO uses CString to split paths at
 * backslashes, and chooses between the file system and embedded resources by whether a path
 * contains a separator. Most conversion helpers catch failures and return a default value.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Specialized;
using System.Text;
using System.IO;
using System.Reflection;
using Microsoft.Win32;

namespace Generic.Util
{
    //=====================================================

    class CConv
     {
       internal static float StringToFloat(string strValue, float defaultVal)
       {
          try {
              return (float)Convert.ToDouble(strValue);
          }
          catch(Exception e) {
              string msg = e.Message;
              return defaultVal;
          }
      }
      internal static double StringToDouble(string strValue, double defaultVal)
      {
         try {
             return Convert.ToDouble(strValue);
         }
         catch(Exception e) {
             string msg = e.Message;
             return defaultVal;
         }
      }
      /// <summary>
      /// Only whole numbers in Int32 range parse; "2.5" or an overflowing value falls back to
      /// defaultVal.
      /// </summary>
      internal static int StringToInteger(string strValue, int defaultVal)
      {
         try {
             return Convert.ToInt32(strValue);
         }
         catch(Exception e) {
             string msg = e.Message;
             return defaultVal;
         }
      }
      internal static bool StringToBoolean(string strValue, bool defaultVal)
      {
         try {
             // "1" is accepted explicitly because Convert.ToBoolean only understands true and
             // false text in any case; "0" and other text fall back to defaultVal.
             if(strValue == "1")
                return true;
         
             return Convert.ToBoolean(strValue);
         }
         catch(Exception e) {
             string msg = e.Message;
             return defaultVal;
         }
      }
   }
    public class CIO
    {
        /// <summary>
        /// Used both to split paths and to rebuild them, and one of the two markers IsFilePath
        /// looks for.
        /// </summary>
        const string SEP_Dir = "\\";

        internal static bool DeleteFile(string filename)
        {
           // Reports whether a file was there to delete; a failed delete throws rather than
           // returning false.
           if(File.Exists(filename)) {
               File.Delete(filename);
               return true;
           }
           return  false;	
       }
       internal static bool WriteCollection(string filename, Collection c)
       {
           // Exceptions are not caught here and reach the caller; each item goes on its own line
           // in its string form.
           if(File.Exists(filename)) { 
               File.Delete(filename);
           }
           StreamWriter sw = File.CreateText(filename);

           for(int i = 0; i < c.Count; i++) {
               sw.WriteLine(c.Item(i));
           }
           sw.Close();
           return  true;	
       }
       
       private static bool ReadToCollection(string filename, Collection v)
       {
           if(!File.Exists(filename)) {
               return false;
           }
           StreamReader sr = File.OpenText(filename);
           // Reads until Peek reports the end of the stream, adding one entry per line without
           // line terminators; a missing file returns false and leaves v untouched.
           while(sr.Peek() != -1) {
               v.Add(sr.ReadLine());
           }
           sr.Close();	
           return  true;	
       }
       internal static Collection LoadDataToCollection(string filename)
       {
           // A missing file yields an empty collection, so callers cannot tell it apart from an
           // empty file.
           Collection c = new Collection();
           ReadToCollection(filename, c);
           return c;
       }	
       internal static bool WriteData(string filename, string data)
       {
           // Replaces the file and writes data exactly as given, with no line terminator;
           // exceptions reach the caller.
           if(File.Exists(filename)) {
               File.Delete(filename);
           }

           StreamWriter sr = File.CreateText(filename);
           sr.Write(data);
           sr.Close();
           return  true;	
       }
       internal static void AppendData(string filename, string data)
       {
           // File.AppendText creates the file when it is missing, so no existence check is needed.
           StreamWriter sr = File.AppendText(filename);
           sr.Write(data);
           sr.Flush();
           sr.Close();
       }
       internal static bool FileExists(string filename)
       {
           return File.Exists(filename);	
       }
       
       internal static string LoadData(string filename)
       {
           // Only paths containing a separator are read; a bare name such as "data.txt" returns ""
           // even if that file exists in the working directory.
           if(!IsFilePath(filename))
               return "";

           Stream stm = GetFileStream(filename);
           if(stm == null)
               return "";

           return GetStringFromStream(stm);
       }
        
       public static string LoadText(string filename)
       {
          // Unlike LoadData, any path form is accepted, and read errors return "" instead of
          // throwing.
          if(!File.Exists(filename))
             return "";

          try {
             StreamReader sr = File.OpenText(filename);
             string val = sr.ReadToEnd();
             sr.Close();
             return val;
          }
          catch(Exception e) {
             string msg = e.Message;
             return "";
          }
       }

       // 2006/10/1 
       internal static bool LoadDataBuffer(string filename, out byte[] outBuffer)
       {
          outBuffer = null;

          if(!File.Exists(filename)) {
             return false;
          }
       
          try {
              FileStream fs = new FileStream(filename, FileMode.Open, FileAccess.Read);
              BinaryReader br = new BinaryReader(fs);
              // Reads the whole file in one ReadBytes call sized by its length; any exception
              // returns false.
              int len = (int)fs.Length;
              outBuffer = br.ReadBytes(len);

              br.Close();
              fs.Close();

              if(outBuffer == null) {
                 return false;
              }
              return true;
          }
          catch(Exception e) {
             string msg = e.Message;
             return false;
          }
      }

      // 2006/10/1 
      internal static bool WriteDataBuffer(string filename, byte[] buffer)
      {
         try {
            // The delete is inside the try, so an existing file that cannot be removed makes the
            // method return false.
            if(File.Exists(filename)) {
                File.Delete(filename);
            }
            
            FileStream fs = new FileStream(filename, FileMode.Create, FileAccess.Write);
            BinaryWriter bw = new BinaryWriter(fs);
            bw.Write(buffer);
            bw.Close();
            fs.Close();
         }
         catch(Exception e) {
             string msg = e.Message;
             return false;
         }
         return true;
      }

       internal static bool DirExists(string dirname)
       {
           return Directory.Exists(dirname);
       }
       internal static bool MakeDir(string dirname)
       {
           if(Directory.Exists(dirname)) {
               return true;
           }
           // Success is judged by checking for the directory afterwards rather than by the call
           // itself.
           Directory.CreateDirectory(dirname);

           return Directory.Exists(dirname);
           }

       internal static bool RemoveDir(string dirname)
       {
           if(!Directory.Exists(dirname)) {
               return  true;
           }
           // The delete is not recursive: a directory that still has contents makes
           // Directory.Delete throw, and that exception is not caught.
           Directory.Delete(dirname);

           return !Directory.Exists(dirname);
       }
       
       internal static bool MakeFullDir(string dirname)
       {
           // Rebuilds the path piece by piece and creates each level except the first piece, such
           // as a drive "C:". For "C:\a\b" the pieces are "C:", "a" and "b", and MakeDir runs on
           // "C:\a" and then "C:\a\b", with a backslash placed between pieces but not after the
           // last.
           Collection strList = CString.StringToStringCollection(dirname, SEP_Dir);
           
           string fdir = "";
           int count = strList.Count;
           for(int i = 0; i < count; i++) {
               fdir += strList.Item(i);	// append
               
               if(i > 0) {
                   if(!MakeDir(fdir))
                       return false;
               }
               if(i != (count - 1))  fdir += SEP_Dir;
           }  
           return Directory.Exists(dirname);
       }

       internal static bool RemoveFullDir(string dirname)
       {
          if(!Directory.Exists(dirname)) {
               return  true;
           }

          // Paths with two or fewer backslashes are refused, so "C:\a\b" (two) returns false while
          // "C:\a\b\c" (three) is deleted recursively with all its contents.
          if(CString.GetTokenCount(dirname, SEP_Dir) <= 2) 
              return false;

          Directory.Delete(dirname, true);
          return !Directory.Exists(dirname);
       }

      internal static bool WriteText(string filename, StringCollection v)
      {
         // Deleting the old file is outside the try, so an error there throws, while errors
         // opening or writing the new file return false.
         if(File.Exists(filename)) { 
            File.Delete(filename);
         }

         try {
            StreamWriter sw = File.CreateText(filename);

            for(int i = 0; i < v.Count; i++) {
                   sw.WriteLine(v[i]);
            }
            sw.Close();
         }
         catch(Exception e) {
             string msg = e.Message;
             return false;
         }
         return true;	
      }

      internal static bool WriteText(string filename, string data)
      {
         if(File.Exists(filename)) { 
            File.Delete(filename);
         }

         try {
             StreamWriter sw = File.CreateText(filename);
             // WriteLine adds a line terminator after data, unlike WriteData, which writes the
             // text as is.
             sw.WriteLine(data);
             sw.Close();
         }
         catch(Exception e) {
             string msg = e.Message;
             return false;
         }
         return true;	
      }

      internal  static bool ReadText(string filename, StringCollection v)
      {
          if(!File.Exists(filename)) {
              return false;
          }

          // Same line-by-line read as ReadToCollection; open and read errors are not caught.
          StreamReader sr = File.OpenText(filename);

          while(sr.Peek() != -1) {
              v.Add(sr.ReadLine());
          }
          sr.Close();	
          return true;	
      }

      internal static Stream GetResourceStream(Type resourceObjectType, string resourcePath)
      {

        try {
            // GetManifestResourceStream returns null for a name not embedded in the type's
            // assembly, so a missing resource and a caught exception look the same to callers.
            return resourceObjectType.Assembly.GetManifestResourceStream(resourcePath);
        }
        catch(Exception e) {
             string msg = e.Message;
             return null;
        }
      }

      internal static Stream GetFileStream(string filename)
      {
          // Returns null for a missing file or one that cannot be opened; the caller owns the
          // returned stream and must close it, as GetStringFromStream does.
          if(!FileExists(filename))
             return null;
          
          try {
             return new FileStream(filename, FileMode.Open, FileAccess.Read);
          }
          catch(Exception e) {
             string msg = e.Message;
             return null;
          }
      }

      internal static string GetStringFromStream(Stream stream)
      {
            if(stream == null)
                return "";

            try {
                // Closing the reader also closes the given stream, so the stream cannot be reused
                // afterwards.
                StreamReader sr = new StreamReader(stream);

                string val = sr.ReadToEnd();
                sr.Close();
                return val;
             }
            catch(Exception e) {
               string msg = e.Message;
               return "";
            }
       }

      internal static Stream GetStreamFromResourceOrFile(Type resourceObjectType, string path)
      {
         // A path containing a separator goes to the file system; anything else is treated as a
         // manifest resource name in resourceObjectType's assembly.
         if(IsFilePath(path))
             return GetFileStream(path);
         
         return GetResourceStream(resourceObjectType, path);
      }

      internal  static string GetTextFromResourceOrFile(Type resourceObjectType, string path)
      {
          Stream stream = GetStreamFromResourceOrFile(resourceObjectType, path);
          if(stream == null)
              return "";

          return GetStringFromStream(stream);
      }	

      internal static bool IsFilePath(string path)
      {
         // "C:\x.txt" and "dir//x.txt" count as file paths, while "Res.x.txt" does not.
         if(path.IndexOf(SEP_Dir) >= 0)
             return true;

         if(path.IndexOf("//") >= 0)
             return true;

         return  false;
      }
   }
    //==========================================================================

    public class Collection
    {
       private ArrayList m_col;
       public Collection()
       {
          m_col = new ArrayList();
       }
       public void Add(object val)
       {
          m_col.Add(val);
       }
       public void Clear()
       {
          m_col.Clear();
       }

       public int Count
       {
           get { return m_col.Count; }
       }

       public object Item(int index)
       {
           // The ArrayList indexer throws ArgumentOutOfRangeException for an index outside 0 to
           // Count-1 rather than returning null.
           return m_col[index];
       }

       public Collection Clone(Collection c)
       {
           // Copies the argument c, not this instance; items are copied by reference into a new
           // list.
           Collection c1 = new Collection();
           for(int i = 0; i < c.Count; i++) {
              c1.Add(c.Item(i));
           }
           return c1;
       }
    }
    //=============================================
    //=============================================

   public class CString
    {
        const int VAL_Zero 		= 0;
        const string VAL_true 	= "true";
        const string VAL_false = "false";

        //===============================================

        public static  string  ReplaceString(string s, string s1, string s2)
        {
            // Every occurrence of s1 is replaced, not just the first.
            StringBuilder sb = new StringBuilder(s);
            sb.Replace(s1, s2);
            return sb.ToString();
        }
       
        /// <summary>
        /// Cuts s at the first occurrence of token into {before, after}, dropping the token. "k=v"
        /// with "=" gives {"k", "v"}; when the token is absent the result is {"", s}, so the whole
        /// string lands in the second slot.
        /// </summary>
        static string[] ParseString1(string s, string token)
        {
            string before = "";
            string after = s;

            int index = s.IndexOf( token );

            if(index >= 0) {
               if(index > 0)
                  before = s.Substring(0, index);
               after = s.Substring( index + token.Length);
            }
            return new string[2] {before, after};
        }
        public  static string  ParseString1(string str, string token, out string remain)
        {
            string[] vv = ParseString1(str, token);
            remain = vv[1];
            return vv[0];
        }

        /// <summary>
        /// Skips past the first token1, then cuts the rest at token2, returning {between, after}:
        /// "f(1)x" with "(" and ")" gives {"1", "x"}. If token1 is missing, the search for token2
        /// starts from the beginning.
        /// </summary>
        public static string[] ParseString(string s, string token1, string token2)
        {
            string[] vv1 = ParseString1(s, token1);
            return ParseString1(vv1[1], token2);
        }
        public  static string ParseString(string str, string token1, string token2, out string remain)
        {
            string[] vv = ParseString(str, token1, token2);
            remain = vv[1];
            return vv[0];
        }

        /// <summary>
        /// "a:b/c" with ":" and "/" returns "a", with "b" and "c" in the outputs; a missing token1
        /// gives "" for the first part.
        /// </summary>
        public static  string ParseStringToThreeParts(string data, string token1, string token2, 
                out string strOut2, out string strOut3)
        {
            string remain;
            string part1 = ParseString1(data, token1, out remain);
            string part3, part2 = ParseString1(remain, token2, out part3);

            strOut2 = part2;
            strOut3 = part3;

            return  part1;
        }
        public static Collection StringToStringCollection(string data, string token)
        {
            // ex: String = "sdfksf child;cxvcxv;sdfsf;"  token = ";"
            

            data += token;
            string remain, part;
            Collection stringCollection = new Collection();
            // Thanks to the appended token the last piece is terminated, so "a;b" yields "a" and
            // "b"; an input already ending in the token, such as "a;b;", gives a trailing empty
            // item, and "" gives one empty item.
            while( data.IndexOf( token ) >= 0) {
                part = ParseString1(data, token, out remain);
                data = remain;
                stringCollection.Add(part);
            }
            return stringCollection;
        }
        public static string Trim(string data)
        {
            return data.Trim();
        }
        
        public static CCollection StringToKeyCollection(string data, string token)
        {
            data += token;
            string remain, part;
            CCollection stringCollection = new CCollection();
            while( data.IndexOf( token ) >= 0) {
               part = ParseString1(data, token, out remain);
               data = remain;
               // Each piece is trimmed and stored as both key and value.
               part = Trim(part);

               stringCollection.Add(part, part);
           }
           return stringCollection;
       }
       public static string CollectionToString(Collection cIn, string token)
       {
          if(cIn == null)
              return "";
          
          int size = cIn.Count;
          string val = "";
          // The token goes between items only, so "a" and "b" with "," give "a,b"; an empty
          // collection gives "".
          for(int i = 0; i < size; i++) {
              val += cIn.Item(i);
              if(i != (size - 1))
                 val += token;
          }
          return val;
       }
       public static string GetStringItem(string sIn, string token, int index)
       {
           string item = "";
           StringCollection itemList = StringToList(sIn, token);
           int count = itemList.Count;
           // An index past the last piece returns "", the same as an empty piece.
           if(count > 0 && index >= 0 && index <= (count - 1)) {
                item = itemList[index];
           }
           return item;
       }
       public static bool StringItemExists(string sIn, string token, string key)
       {
           CCollection keys = StringToKeyCollection(sIn, token);
           return keys.Exists(key);
       }

       public static string GetKeyValue(string attrib, string key)
       {
           return GetAttribValue(attrib, key, "=", ";");
       }

       public static string GetAttribValue(string attrib, string prop, string token1, string token2)
       // return part between "token1" and "token2" 
       {
           string val = "";
           if( attrib.Length == 0)
              return val;

           string start = "";
       
           // Appending token2 lets the last value end the same way as the others.
           attrib += token2;
           if(attrib.IndexOf( prop ) < 0) {
               return val;
           }
           string[] v;
           // Each pass moves past the next occurrence of prop and stops when the trimmed rest
           // starts with token1, so spaces before the separator are allowed; if no occurrence
           // qualifies, "" is returned.
           while(true) {
               v = ParseString1(attrib, prop);
               attrib = v[1];
               attrib = attrib.Trim();	
                
               if(attrib.Length > token1.Length) {
                  start = attrib.Substring(0, token1.Length);
                  if(start.CompareTo(token1) == 0) {
                      break;
                  }
               }
               if(attrib.IndexOf(prop ) < 0) {
                  return val;
               }
           }

           // With "=" and ";", for prop "b" in "a=1; b = \"x y\"" the rest after "b" trims to "=
           // \"x y\";", the text between "=" and ";" is " \"x y\"", and the quote step below
           // reduces it to "x y".
           v = ParseString(attrib, token1, token2);
        
           val = v[0];
           // Only the text between the first two double quotes is kept.
           if(val.IndexOf("\"") >= 0) {
               v = ParseString(val, "\"", "\"");
               val = v[0];
           }
           return val.Trim();
       }

       public static int GetTokenCount(string data, string token)
       {
           // # of tokens in the string
           string work = data;
           string[]  v;
           int sum = 0;
           // Counts non-overlapping occurrences from left to right: "C:\a\b" with "\" gives 2, and
           // "aaa" with "aa" gives 1.
           while(work.IndexOf(token) >= 0) {
               sum += 1;
               v = ParseString1(work, token);
               work = v[1];
           }
           return  sum;
       }
       	    
       public  static string[] StringToStringArray(string data, string token)
       {
          string remain;
              //  # of tokens in the string

          remain = data + token;
          // After the token is appended, the count equals the number of pieces, so "a,b" with ","
          // gives {"a", "b"} and "" gives {""}.
          int tokenCount = GetTokenCount(remain, token);
          string[] s = new string[tokenCount];
          string[] v;
          for(int i = 0; remain.IndexOf(token) >= 0 && i < tokenCount; i++) {
              v = ParseString1(remain, token);
              remain = v[1];
              s[i] = v[0];
          }
           return s;
       }

       static int Len(string data)
       {
           return data.Length;
       }
       public static string Left(string data, int count)
       {
           // For non-empty data, count must lie between 0 and the length, since Substring throws
           // otherwise; empty data returns "" whatever the count.
           if(data.Length == 0)
               return "";

           return data.Substring(0, count);
       }
       public static string Right(string data, int count)
       {
           int start = data.Length - count;
           // Asking for more characters than exist returns the whole string.
           if(start < 0) {
               return  data;
           }
           return data.Substring(start, count);
       }

       public static string SingleRevSplit(string data, string token, out string strOut2)
       {
            string remain;
            string part = "";
            // Splits at the last occurrence: "a/b/c" with "/" gives index 3, nLen1 3 and nLen2 5 -
            // 1 - 3 = 1, so "a/b" is returned and "c" goes to strOut2; without the token the whole
            // string is returned and strOut2 is "".
            int nIndex = data.LastIndexOf(token);
            if(nIndex >= 0) {
               int nLen1 = nIndex;
               int nLen2 = data.Length - token.Length - nLen1; 
               part = Left(data, nLen1);
               remain = Right(data, nLen2);
            }
            else {
                part = data;
                remain = "";
            }
            strOut2 = remain;

            return part;
       }

       public static string  RevGetPartAfter(string data, string token)
       {
           string part2;
           SingleRevSplit(data, token, out part2);
           
           return part2;
       }

       public static string  RevGetPartBefore(string data, string token)
       {
          string part2;
          string part1 = SingleRevSplit(data, token, out part2);
          return part1;
       }

       public static bool Contain(string data, string token)
       {
           return (data.IndexOf(token) >= 0);	
       }
       
       public static string  RemoveQuote(string strIn, string charToken)
       {
           string data = Trim(strIn);
           // Returns strIn untouched, surrounding spaces included, unless the trimmed text has the
           // quote at both ends; " 'x' " with "'" gives "x".
           if(Len(data) < 2)
              return strIn;

           if( Left(data, 1) == charToken &&
                Right(data, 1) == charToken) {
              data = Right(data, Len(data) - 1);
              data = Left(data, Len(data) - 1);
              return data;
           }
           return strIn;
       }

       public static string RemoveSQ(string data)
       {
           return RemoveQuote(data, "'");
       }

       public static string RemoveDQ(string data)
       {
           return RemoveQuote(data, "\"");
       }

       public static bool StartWith(string data, string token)
       {
           return (data.IndexOf(token) == 0);
       }

       public static bool EndWith(string data, string token)
       {
           // The last occurrence must end exactly at the end of data: "abab" with "ab" has its
           // last index at 2, which equals 4 - 2, so the result is true.
           long pos = data.LastIndexOf(token);
           if(pos < 0)
              return false;

           return ( pos == (data.Length - token.Length) );

       }

       public static string GetPartBefore(string data, string token)
       {
           string remain;
           // Returns "" when the token is absent, because ParseString1 puts the whole string in
           // the remainder.
           return ParseString1(data, token, out remain);	
       }

       public static string GetPartBetween(string data, string token1, string token2 )
       {
           string remain;
           return ParseString(data, token1, token2, out remain );
       }
       public static string GetPartAfter(string data, string token)
       {
           // Everything after the first token, or "" when it is absent; "a=b=c" with "=" gives
           // "b=c".
           string remain = data;
           if(Contain(remain, token)) {
               ParseString1(remain, token, out remain);
           }
           else {
               remain = "";
           }
           return remain;
       }

       public static string RepeatString(string data, int count)
       {
           string val = "";
           int i;
           // A count of zero or less gives "".
           for(i = 0; i < count; i++) {
               val += data;
           }
           return val;
       }

       // Cute Short-hand Methods
       public static string ChopLeft(string data, string edge_token)
       {
           // Only one leading copy of edge_token is removed: "//x" with "/" gives "/x".
           if( StartWith(data, edge_token)) {
              return Right(data, data.Length - edge_token.Length);
           }
           return data;
       }

       public static string ChopLeft(string data, int length)
       {
           // Drops the first length characters: "abcdef" with 2 gives start 4 and returns "cdef";
           // when length covers the whole string, data comes back unchanged rather than empty.
           int start = data.Length - length;
           if( start > 0 ) {
               return Right(data, start);
           }
           return data;
       }
       public static string ChopRight(string data, string edge_token)
       {
           if( EndWith(data, edge_token)) {
               return Left(data, data.Length - edge_token.Length);
           }
           return data;
       }

       public static string ChopRight(string data, int length)
       {
           // Drops the last length characters: "abcdef" with 2 returns "abcd"; as in ChopLeft, a
           // length covering the whole string leaves data unchanged.
           int count = Len(data) - length;
           if( count > 0 ) {
               return Left(data, count);
           }
           return data;
       }

       public static string MustStartWith(string data, string token)
       {
           if(!StartWith(data, token)) {
               return token + data;
           }
           return data;
       }

       public static string MustEndWith( string data, string token)
       {
           if( !EndWith(data, token)) {
               return data + token;
           }
           return data;
       }
       public static string MustNotStartWith(string data, string token)
       {
           if(!StartWith(data, token)) {
               return data;
           }

           return  ChopLeft(data, token);
       }
       public static CCollection StringToCCollection(string attrib, string token1, string token2)
       {
           // Map
           string rs, part2;
           CCollection cc = new CCollection();
           // Splits into entries at token1, then each entry at its first token2 into a trimmed key
           // and value: "a=1; b=2" with ";" and "=" maps a to 1 and b to 2, and an entry without
           // token2 gets key "" with the entry as its value.
           Collection cList = StringToStringCollection(attrib, token1);
           for(int i = 0; i < cList.Count; i++) {
              rs = ToStr(cList.Item(i));
              part2 = ParseString1(rs, token2, out rs);
              string key = Trim(part2);
              string val = Trim(rs);

              cc.Add(key, val);	
           }
           return cc;
       }

        public static bool IsSQ(string data )
        {
            if(Len(data) < 2)
                return false;

            return	( Left(data, 1) == "'" &&
                        Right(data, 1) == "'");	
        }
        public static string SQ(string data)
        {
            // Text already in single quotes is returned as is, so SQ does not wrap it twice; DQ
            // below always adds quotes.
            if(IsSQ(data))		return data;
            return "'" + data + "'";
        }

        public static string DQ( string  data )
        {
            return "\"" +data + "\"";
        }

        //==========================================================

        public static string ToStr(object obj)
        {
            if( obj == null)
                return "";
            return obj.ToString();
        }

        public static object ToConvert(object val)
        {
            if(val == null)
                return null;

            string text = ToStr(val);
            // Chooses by the runtime type's short name and parses the value's own text again, so
            // an int, long, bool, double or float comes back as that same type; a string comes
            // back as its text and any other type unchanged.
            string name     = val.GetType().Name;
            if(name == "Int32")
        		return ToInteger(text);
            if(name == "Int64")
                return  ToLong(text);
            if(name == "Boolean")
                return  ToBoolean(text);	
            if(name == "Double")
                return  ToDouble(text);	  

            if(name == "Single")
               return  ToFloat(text, 0);
            
          if(name == "String")
              return text;
          
          return val;
       }

       public static int BoolToInteger(bool bValue)
       {
           return (bValue)? 1:0;
       }
       
       public static object CondValue(bool bCond, object val1, object val2)
       {
           return (bCond)? val1: val2;
       }
       
       public static bool ToBool(string data)
       {
           // Null, "", "0" and "1" are handled before lowering case; other text then reaches
           // Convert.ToBoolean with nothing to catch its exception, so "yes" throws
           // FormatException, unlike ToBoolean below, which returns a default.
           if(data == null)  return false;
                
           if(data == "")    return false;
       
           if(data == "0")   return false;

           if(data == "1")   return true;

           data = data.ToLower();
           if(data == VAL_true)  return true;
           if(data == VAL_false) return false;


           return Convert.ToBoolean(data);
        }

        public static long RoundToLong(double val)
        {
            // Convert.ToInt64 rounds half to even, so 2.5 gives 2 and 3.5 gives 4; values outside
            // the long range throw OverflowException.
            return Convert.ToInt64(val);
        }

        public static long ToLong(string strValue)
        {
            long defaultVal = 0;	// 2007/5/18
            return ToLong(strValue, defaultVal);
        }

      public static long ToLong(string strValue, long defaultVal)
      { 
         try {
             return Convert.ToInt64(strValue);
         }
         catch(Exception e) {
             string msg = e.Message;
         
             return defaultVal;
         }
      }

      public static int RoundToInteger(double val)
      {
          // Same half-to-even rounding as RoundToLong, into the int range.
          return Convert.ToInt32(val);
      }

      public static int ToInteger(object val)
      {
          int defaultVal = 0;	// 2007/5/18

          return ToInteger(val, defaultVal);
      }

      public static int ToInteger(object objVal, int defaultVal)
      { 
         try {
             // The value passes through its text, so null becomes "" and fails, and "3.0" or a
             // double 3.5 also fail; each failure returns defaultVal.
             return Convert.ToInt32(ToStr(objVal));
         }
         catch(Exception e) {
             string msg = e.Message;
         
             return defaultVal;
         }
      }

      public static double ToFloat(string strValue)
      {
         // Parses through float but returns double, so the result has only float precision.
         return ToFloat(strValue, 0);
      }

      public static float ToFloat(string strValue, float defaultVal)
      {
         try {
             return (float)Convert.ToDouble(strValue);
         }
         catch(Exception e) {
              string msg = e.Message;
              return defaultVal;
         }
      }

      public static double ToDouble(string strValue)
      {
         double defaultVal = 0.0;
         return ToDouble(strValue, defaultVal);
      }

      public static double ToDouble(string strValue, double defaultVal)
      {
         try {
             return Convert.ToDouble(strValue);
         }
         catch(Exception e) {
              string msg = e.Message;
              return defaultVal;
         }
      }

      public static bool ToBoolean(object val)
      {
         bool defaultVal = false;
         return ToBoolean(val, defaultVal);
      }

      public static bool ToBoolean(object val, bool defaultVal)
      {
         string strValue = ToStr(val);
         try {
             // "1" is true explicitly; other text goes to Convert.ToBoolean, so "0", "yes", "" and
             // null return defaultVal.
             if(strValue == "1")
                 return true;
         
             return Convert.ToBoolean(strValue);
         }
         catch(Exception e) {
             string msg = e.Message;
             return defaultVal;
         }
      }
      public static string CCollectionToString(CCollection ccIn, string itemSep, string valueSep)
      {
         if (ccIn == null)
            return "";

         int size = ccIn.Count;
         string val = "";
         for (int i = 0; i < size; i++)
         {
            // Each entry is written as key, valueSep, value, with itemSep between entries, so "="
            // and ";" give "a=1;b=2", the form StringToCCollection reads back with ";" and "=".
            val += (ccIn.Key(i) + valueSep + ccIn.Item(i));
            if (i < (size - 1))
               val += itemSep;
         }
         return val;
      }

      public static int GetEnumValue(Type enumType, string strValueName)
      {
            try {
                // Enum.Parse is case-sensitive here and also accepts numeric text; an unknown
                // name, null or empty text returns -1.
                return (int)Enum.Parse(enumType, strValueName);
            }
             catch {
                return -1;
             }
        }

      //==========================================================
      public static bool IsNumeric(object obj)
      {
         string data = ToStr(obj);
         try {
             // Only text that parses as an Int32 counts, so "12" is numeric but "1.5", "" and
             // values beyond the Int32 range are not.
             Convert.ToInt32(data);
             return true;
         }
         catch(Exception e) {
             string msg = e.Message;
             return false;
         }
      }

      static StringCollection StringToList(string sIn, string token)
      {
          StringCollection stringCollection = new StringCollection();
          // Same splitting as StringToStringCollection, giving untrimmed pieces in a
          // StringCollection.
          sIn += token;
          while(sIn.IndexOf(token) >= 0) {
             string[] rs = ParseString1(sIn, token);
             stringCollection.Add(rs[0]);
             sIn = rs[1];
          }
          return stringCollection;
      }
      static string ListToString(StringCollection cIn, string token)
      {
          string val = "";
          int size = cIn.Count;
          for(int i = 0; i < size; i++) {
              val += cIn[i];
              if(i != (size - 1))
                  val += token;
          }

          return val;
      }

      public static void GetAttribList(string attrib, string token1, string token2,
            StringCollection list1, StringCollection list2)
      {	
        StringCollection tokenList = StringToList(attrib, token1);
        for(int i = 0; i < tokenList.Count; i++) {
            string rs = tokenList[i];
            // ParseString1 always returns two elements, so every piece is added: "a = 1;b=2" with
            // ";" and "=" gives names a and b with values 1 and 2, and a piece without token2 adds
            // "" to list1 and the whole piece to list2.
            string[] v = ParseString1(rs, token2);
            if(v.Length > 0) {
               list1.Add(v[0].Trim());
               list2.Add(v[1].Trim());
            }
        }
	 }
   }//  end of class CString
}
