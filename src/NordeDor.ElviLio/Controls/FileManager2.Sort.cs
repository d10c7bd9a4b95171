using System;
using System.IO;

namespace NordeDor.ElviLio.Controls
{
    public partial class FileManager2
    {
        /// <summary>
        /// Orders a folder listing by the clicked column of the normal view (0 name, 1 size,
        /// 2 type, 3 date modified, 4 attributes), ascending for order 0 and descending for 1.
        /// Folders always come before files.
        /// </summary>
        private static class Sort
        {
            public static void SortDirectory(ref FileSystemInfo[] infos, int order, int column)
            {
                Array.Sort(infos, (a, b) =>
                {
                    bool aDir = a is DirectoryInfo;
                    bool bDir = b is DirectoryInfo;
                    if (aDir != bDir)
                        return aDir ? -1 : 1;
                    int result;
                    switch (column)
                    {
                        case 1:
                            result = SizeOf(a).CompareTo(SizeOf(b));
                            break;
                        case 2:
                            result = string.Compare(a.Extension, b.Extension, StringComparison.OrdinalIgnoreCase);
                            break;
                        case 3:
                            result = a.LastWriteTime.CompareTo(b.LastWriteTime);
                            break;
                        case 4:
                            result = a.Attributes.ToString().CompareTo(b.Attributes.ToString());
                            break;
                        default:
                            result = 0;
                            break;
                    }
                    if (result == 0)
                        result = string.Compare(a.Name, b.Name, StringComparison.CurrentCultureIgnoreCase);
                    return order == 1 ? -result : result;
                });
            }

            private static long SizeOf(FileSystemInfo info)
            {
                FileInfo f = info as FileInfo;
                return f == null ? 0 : f.Length;
            }
        }
    }
}
