/*
 * Collects the virtual paths of .js files under a starting application directory. It maps each
 * directory to disk through the server, adds its scripts in sorted order, then descends into
 * sorted subdirectories when recursion is on. A directory whose name starts with an underscore, or
 * that exactly matches an exclude path, is skipped with everything beneath it. The starting
 * directory can be cut off the front of each result.
 */
using System;
using System.Collections;
using System.IO;
using System.Web;

namespace Telerik.RadWindowUtils
{
    public class IncludeScriptsBuilder
    {		
		private string _dir;
        private HttpServerUtility _server;
        private string[] _excludePaths;
        private bool _recursive = true;
        private bool _excludeRootPath = true;
        private string _rootPath = "";

        public IncludeScriptsBuilder(HttpServerUtility server, string dir, string[] excludePaths, bool recursive, bool excludeRootPath)
        {
            _dir = dir;
            _server = server;
            // Null becomes an empty array, so the exclude loop needs no null case.
            _excludePaths = excludePaths == null ? new string[0] : excludePaths;
            _recursive = recursive;
            _excludeRootPath = excludeRootPath;
            // With null or "" the prefix is empty, StartsWith always matches and Substring(0)
            // leaves each path unchanged.
            _rootPath = dir == null || dir == "" ? "" : dir;
        }

        public ArrayList GetJavaScriptFiles()
        {
            ArrayList scripts = new ArrayList();
            if (_dir != null)
                GetJavaScriptFilesRecursive(_dir, scripts);
            return scripts;
        }

        void GetJavaScriptFilesRecursive(string dir, ArrayList scripts)
        {            
			// Dropping the slash lets Path.GetFileName return the last directory name and lets
			// exclude paths compare without one: "~/js/" becomes "~/js".
			if (dir.EndsWith("/") || 
				dir.EndsWith("\\"))
			{
                dir = dir.Substring(0, dir.Length - 1);
			}
         
            if (Path.GetFileName(dir).StartsWith("_"))
                return;
            if (_excludePaths != null && _excludePaths.Length > 0)
            {
                foreach (string path in _excludePaths)
                {
                    if (dir.Equals(path))
                        return;
                }
            }
            string dirPath = _server.MapPath(dir);			
			
			 if (Directory.Exists(dirPath)) 
			 {				
                string[] paths = Directory.GetFiles(dirPath, "*.js");                

				Array.Sort(paths); 
                for (int i = 0; i < paths.Length; i++)
                {
                    string path = this.FixPath(paths[i], dir, dirPath);
                    // With root "~/js/" the file "~/js/a.js" becomes "a.js"; with root "~/js" it
                    // becomes "/a.js".
                    if (_excludeRootPath && path.StartsWith(_rootPath))
                        path = path.Substring(_rootPath.Length);					
					
					scripts.Add(path);
                }

			
                paths = Directory.GetDirectories(dirPath);
				Array.Sort(paths);	
                // With recursion off the body never runs, so only the top directory is listed.
                for (int i = 0; i < paths.Length && _recursive; i++)
                    this.GetJavaScriptFilesRecursive(this.FixPath(paths[i], dir, dirPath), scripts);				
			  }
            
        }

        
        private string FixPath(string path, string dir, string dirPath)
        {
            // Cuts the mapped directory and one separator off the physical path and appends the
            // rest to dir: "C:\site\js\a.js" under "C:\site\js" with dir "~/js" gives "~/js/a.js".
            return Utility.VerifyTrailingSlash(dir) + path.Substring(dirPath.Length + 1);
        }
    }
}
