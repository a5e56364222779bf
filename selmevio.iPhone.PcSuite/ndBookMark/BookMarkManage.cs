/*
 * Mirrors a phone's Favorites folder as a flat ArrayList of BookMarksNode objects and keeps the
 * device's folders and .url files in step with edits to that list. Nodes form a tree only through
 * each node's ParentWebBookmarkUUID matching another node's WebBookmarkUUID, and every lookup is a
 * linear scan over the list. loadBookMark rebuilds the list from a root node, and handleNode walks
 * the device directories depth-first to fill in the rest. Most edit calls act on the device first
 * through DirectoryDevice, FileDevice and FileHelper, and change the list only when that step
 * reports success. Bookmark files are written on the PC as an INI-style [InternetShortcut] file
 * and then copied to the phone, and reading copies them back the other way.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Collections;
using System.IO;
using selmevio.ndWin32;
using WindowsMobile;
using selmevio.brireRo;
using System.Text;


namespace selmevio.iPhone.PcSuite.ndBookMark
{
    /// <summary>
    /// 书签管理
    /// </summary>
    public class BookMarkManage
    {

        #region 属性


        /// <summary>
        /// Shared by every method here. Because nodes are found by scanning, list order only
        /// decides display position among siblings.
        /// </summary>
        public ArrayList bookMarkAl = new ArrayList();//书签数据集合

        /// <summary>
        /// Copies files between the PC and the device, in both directions.
        /// </summary>
        private FileHelper fileHelper = new FileHelper();

        #endregion 




        #region 公共函数


        /// <summary>
        /// 加载数据
        /// </summary>
        /// <param name="strPath">Favorites文件夹的手机端路径</param>
        /// <returns></returns>
        public bool loadBookMark(string strPath)
        {
            // Without this clear, loading twice would leave duplicate nodes.
            bookMarkAl.Clear();

            // Leaves exactly one trailing backslash, since TrimEnd removes all of them first:
            // "\Fav" and "\Fav\\" both become "\Fav\".
            strPath = strPath.TrimEnd('\\') + "\\";

            // The root has parent "0" and no Title, and it stands for the Favorites folder itself.
            BookMarksNode rootNode = new BookMarksNode();
            rootNode.ParentWebBookmarkUUID = "0";
            rootNode.FilePath = strPath;
            rootNode.BookmarkType = WebBookmarkType.WebBookmarkTypeList;
            bookMarkAl.Add(rootNode);

            // Root children are linked by the UUID the root node already carries, so it must be
            // read after the node is created.
            handleNode(strPath, rootNode.WebBookmarkUUID);

            // Reports true whatever the device returned.
            return true;
        }


        /// <summary>
        /// 递归遍历当前文件夹
        /// </summary>
        /// <param name="strPath"></param>
        /// <param name="parentId"></param>
        private void handleNode(string strPath, string parentId)
        {
            strPath = strPath.TrimEnd('\\') + "\\";

            System.Collections.Generic.List<FileItem> fileitems = DirectoryDevice.GetDirectorysAndFiles(strPath + "\\");

            BookMarksNode NewNode, fileNode;

            // Recursion happens inside the loop, so each folder's descendants land in the list
            // directly after it and before its next sibling.
            foreach (FileItem fileitem in fileitems)
            {
                if (fileitem.IsFolder)
                {
                    NewNode = new BookMarksNode();
                    NewNode.ParentWebBookmarkUUID = parentId;
                    // Folder paths always end in a backslash, which is the form RebindFilePath and
                    // MovePhoneDir also build.
                    NewNode.FilePath = strPath + fileitem.FileName + "\\";
                    NewNode.Title = fileitem.FileName;
                    NewNode.BookmarkType = WebBookmarkType.WebBookmarkTypeList;
                    bookMarkAl.Add(NewNode);

                    handleNode(NewNode.FilePath, NewNode.WebBookmarkUUID);
                }
                else
                {
                    // Every non-folder entry becomes a leaf, whatever its extension.
                    fileNode = new BookMarksNode();
                    fileNode.ParentWebBookmarkUUID = parentId;
                    fileNode.FilePath = strPath + fileitem.FileName;
                    // Replace strips every ".url" substring, e.g. "News.url" gives the title
                    // "News".
                    fileNode.Title = fileitem.FileName.Replace(".url", "");
                    fileNode.BookmarkType = WebBookmarkType.WebBookmarkTypeLeaf;

                    bookMarkAl.Add(fileNode);
                }
            }
        }



        /// <summary>
        /// 向后台传递重命名文件夹指令后，后台统一设置结点文件路径
        /// </summary>
        /// <param name="rootuuid">根结点uuid</param>
        /// <param name="rootPath">根文件路径</param>
        public void RebindFilePath(string rootuuid, string rootPath)
        {
            // Rebuilds paths from titles rather than old paths, and changes only the list, not the
            // device. rootPath must end in a backslash: with "\Fav\Work\", child folder "Docs"
            // becomes "\Fav\Work\Docs\" and leaf "Mail" becomes "\Fav\Work\Mail.url".
            ArrayList children = getChildrenNodes(rootuuid);

            for (int i = 0; i < children.Count; i++)
            {
                BookMarksNode bn = (BookMarksNode)(children[i]);

                if (bn.BookmarkType == WebBookmarkType.WebBookmarkTypeList)
                {
                    bn.FilePath = rootPath + bn.Title + "\\";

                    // Recursion carries the new path down to every descendant folder.
                    this.RebindFilePath(bn.WebBookmarkUUID, bn.FilePath);
                }
                else
                {
                    bn.FilePath = rootPath + bn.Title + ".url";
                }
            }
        }


        /// <summary>
        /// 检查是否存在相同父亲结点的相同类型相同文件名存在
        /// </summary>
        /// <param name="parentId"></param>
        /// <param name="newTitle"></param>
        /// <returns></returns>
        public bool checkChildrenExist(string parentId, string newTitle, WebBookmarkType type)
        {
            // Titles are compared exactly and case-sensitively, and the type must match too, so a
            // folder and a bookmark may share a title.
            ArrayList childrens = getChildrenNodes(parentId);

            for (int i = 0; i < childrens.Count; i++)
            {
                if (((BookMarksNode)childrens[i]).Title == newTitle && ((BookMarksNode)childrens[i]).BookmarkType == type)
                {
                    return true;
                }
            }

            return false;
        }


        /// <summary>
        /// 获取指定WebBookmarkUUID对应结点信息
        /// </summary>
        /// <param name="WebBookmarkUUID"></param>
        /// <returns></returns>
        public BookMarksNode getNode(string WebBookmarkUUID)
        {
            // Returns the first node with that UUID, or null when none matches.
            for (int i = 0; i < bookMarkAl.Count; i++)
            {
                if (((BookMarksNode)bookMarkAl[i]).WebBookmarkUUID == WebBookmarkUUID)
                {
                    return (BookMarksNode)bookMarkAl[i];
                }
            }

            return null;
        }


        /// <summary>
        /// 获取子结点
        /// </summary>
        /// <param name="parentWebBookmarkUUID"></param>
        /// <returns></returns>
        public ArrayList getChildrenNodes(string parentWebBookmarkUUID)
        {
            // Returns a new list of the same node objects, in list order, so changes to them also
            // show in bookMarkAl.
            ArrayList retAl = new ArrayList();

            for (int i = 0; i < bookMarkAl.Count; i++)
            {
                if (((BookMarksNode)bookMarkAl[i]).ParentWebBookmarkUUID == parentWebBookmarkUUID)
                {
                    retAl.Add(bookMarkAl[i]);
                }
            }

            return retAl;
        }


        /// <summary>
        /// 删除结点
        /// </summary>
        /// <param name="WebBookmarkUUID"></param>
        /// <returns></returns>
        public bool deleteNode(string WebBookmarkUUID)
        {
            BookMarksNode BaseNode = getNode(WebBookmarkUUID);

            // The device entry is removed before the list is touched. A folder is deleted as a
            // directory, and a leaf as a file.
            if (BaseNode.BookmarkType == WebBookmarkType.WebBookmarkTypeList)
            {
                if (DirectoryDevice.Exists(BaseNode.FilePath.Trim('\\') + "\\"))
                {
                    DirectoryDevice.Delete(BaseNode.FilePath.Trim('\\') + "\\");
                }
            }
            else
            {
                if (FileDevice.Exists(BaseNode.FilePath))
                {
                    FileDevice.Delete(BaseNode.FilePath);
                }
            }

            // Removes only the first match found from the end, then stops.
            for (int i = bookMarkAl.Count - 1; i >= 0; i--)
            {
                if (((BookMarksNode)bookMarkAl[i]).WebBookmarkUUID == WebBookmarkUUID)
                {
                    bookMarkAl.RemoveAt(i);
                    break;
                }
            }

            // Removes descendants from the list only, with no device calls.
            deleteChildren(WebBookmarkUUID);

            return true;
        }


        /// <summary>
        /// 删除子结点
        /// </summary>
        /// <param name="parentUUID"></param>
        private void deleteChildren(string parentUUID)
        {
            string sonUUIDs = string.Empty;

            // Scanning backwards lets RemoveAt run without shifting indices that are still to be
            // visited.
            for (int i = bookMarkAl.Count - 1; i >= 0; i--)
            {
                if (((BookMarksNode)bookMarkAl[i]).ParentWebBookmarkUUID == parentUUID)
                {
                    // Removed UUIDs are joined with "*#" separators, e.g. "*#a*#b", which the
                    // Split below turns into ["a", "b"] for the recursive pass over grandchildren.
                    sonUUIDs += "*#" + ((BookMarksNode)bookMarkAl[i]).WebBookmarkUUID;
                    bookMarkAl.RemoveAt(i);
                }
            }

            string[] sonUUIDArr = sonUUIDs.Split(new string[] { "*#" }, StringSplitOptions.RemoveEmptyEntries);

            foreach (string son in sonUUIDArr)
            {
                deleteChildren(son);
            }
        }

        /// <summary>
        /// 更新指定结点(判断更新的是根文件夹还是叶子结点，若是根文件夹则重新修改文件路径)
        /// </summary>
        /// <param name="bookNode"></param>
        /// <returns></returns>
        public bool updateNode(BookMarksNode bookNode, string oldFileOrDirPath, int UpdateFlag)
        {
            // Forwards with no second manager. That argument is read only when a folder is moved.
            return updateNode(bookNode, oldFileOrDirPath, UpdateFlag, null);
        }


        /// <summary>
        /// 更新指定结点(判断更新的是根文件夹还是叶子结点，若是根文件夹则重新修改文件路径)
        /// </summary>
        /// <param name="bookNode"></param>
        /// <returns></returns>
        public bool updateNode(BookMarksNode bookNode, string oldFileOrDirPath, int UpdateFlag, BookMarkManage book)
        {
            //如果上层设置了移动/重命名标志位，则进行相应操作,0表示不进行，1表示重命名，2表示移动路径
            if (1 == UpdateFlag)
            {
                // Rename mode: a folder is renamed on the device, while a bookmark is deleted and
                // rewritten at its new path with its URL.
                bool result = false;

                if (bookNode.BookmarkType == WebBookmarkType.WebBookmarkTypeList)
                {
                    result = RenameFolder(oldFileOrDirPath, bookNode.FilePath);
                    if (result)
                    {
                        // The folder's bookmarks and subfolders now lie under the new path.
                        RebindFilePath(bookNode.WebBookmarkUUID, bookNode.FilePath);
                    }
                }
                else
                {
                    result = UpdateBookMark(oldFileOrDirPath, bookNode.FilePath, bookNode.URLString);
                }

                if (!result)
                {
                    return false;
                }
            }
            else if (2 == UpdateFlag)
            {
                // In move mode, oldFileOrDirPath carries the destination: it is the target parent
                // for MovePhoneDir and the target file path for MoveBookMark.
                bool result = false;

                // Folder moves copy the tree under the new parent, then delete the old folder.
                if (bookNode.BookmarkType == WebBookmarkType.WebBookmarkTypeList)
                {
                    //原路径
                    string sourcePath = bookNode.FilePath;
                    //先拷贝
                    result = this.MovePhoneDir(oldFileOrDirPath, bookNode, book);

                    //若移动成功删除老的
                    if (result)
                    {
                        // sourcePath was captured before MovePhoneDir rewrote bookNode.FilePath,
                        // so this still names the old folder.
                        if (DirectoryDevice.Exists(sourcePath.TrimEnd('\\') + "\\"))
                        {
                            DirectoryDevice.Delete(sourcePath.TrimEnd('\\') + "\\");
                        }
                    }
                }
                else
                {
                    result = MoveBookMark(oldFileOrDirPath, bookNode.FilePath);
                }

                if (!result)
                {
                    return false;
                }

                //若WebBookmarkTypeList，在移动之前先手工设置文件目录oldFileOrDirPath，防止在更新bookMarksNode时已经设置好了弄不到oldpath
                if (bookNode.BookmarkType == WebBookmarkType.WebBookmarkTypeLeaf)
                {
                    // After a leaf move the file lives at oldFileOrDirPath, so the node takes that
                    // path.
                    bookNode.FilePath = oldFileOrDirPath;
                }
            }

            //修改属性
            for (int i = 0; i < bookMarkAl.Count; i++)
            {
                // Any other flag value skips device work and just stores the node. If no UUID
                // matches, the list stays unchanged and true is still returned.
                if (((BookMarksNode)bookMarkAl[i]).WebBookmarkUUID == bookNode.WebBookmarkUUID)
                {
                    bookMarkAl[i] = bookNode;
                }
            }

            return true;
        }


        /// <summary>
        /// 检查是否拥有子节点
        /// </summary>
        /// <param name="parentUUID"></param>
        /// <returns></returns>
        public bool IsHaveChildren(string parentUUID)
        {
            // True as soon as any direct child is found.
            for (int i = bookMarkAl.Count - 1; i >= 0; i--)
            {
                if (((BookMarksNode)bookMarkAl[i]).ParentWebBookmarkUUID == parentUUID)
                {
                    return true;
                }
            }

            return false;
        }


        /// <summary>
        /// 新建结点(根目录则descNodeUUID为空)
        /// </summary>
        /// <param name="bookNode"></param>
        /// <param name="descNodeUUID"></param>
        /// <param name="isBefore"></param>
        /// <returns></returns>
        public bool InsertBookMarkNode(BookMarksNode bookNode, string descNodeUUID, bool isBefore)
        {
            // The device entry comes first. CreateFolder and CreateBookMark both fail if the
            // target already exists, and then the list is left unchanged.
            bool result = false;
            if (bookNode.BookmarkType == WebBookmarkType.WebBookmarkTypeList)
            {
                result = this.CreateFolder(bookNode.FilePath);
            }
            else
            {
                result = this.CreateBookMark(bookNode.FilePath, bookNode.URLString);
            }

            if (!result)
            {
                return false;
            }

            // An empty descNodeUUID appends the node at the end.
            if (descNodeUUID == string.Empty)
            {
                bookMarkAl.Add(bookNode);
                return true;
            }

            /*Web后台采用的UI排序算法，不会出现在两个文件夹间相邻插入文件夹项，因此需要手动调整*/
            for (int i = 0; i < bookMarkAl.Count; i++)
            {
                if (((BookMarksNode)bookMarkAl[i]).WebBookmarkUUID == descNodeUUID)
                {
                    // isBefore puts the node at the target's index, pushing the target down one
                    // place. Otherwise it lands right after the target, and both branches below do
                    // that.
                    if (isBefore)
                    {
                        bookMarkAl.Insert(i, bookNode);
                    }
                    else
                    {
                        if (i != bookMarkAl.Count - 1)
                        {
                            bookMarkAl.Insert(i + 1, bookNode);
                        }
                        else
                        {
                            bookMarkAl.Add(bookNode);
                        }
                    }
                    break;
                }
            }
            return true;
        }


        /// <summary>
        /// 移动结点
        /// </summary>
        /// <param name="sourceNodeUUID"></param>
        /// <param name="descNodeUUID"></param>
        /// <param name="isBefore"></param>
        /// <returns></returns>
        public bool MoveBookMarkNode(string sourceNodeUUID, string descNodeUUID, bool isBefore)
        {
            // Only reorders the list: no device change and no change of parent. If the source and
            // destination UUIDs are the same, the else-if leaves desti at -1 and the method
            // returns false.
            int sourcei = -1;
            int desti = -1;
            for (int i = 0; i < bookMarkAl.Count; i++)
            {
                if (((BookMarksNode)bookMarkAl[i]).WebBookmarkUUID == sourceNodeUUID)
                {
                    sourcei = i;
                }
                else if (((BookMarksNode)bookMarkAl[i]).WebBookmarkUUID == descNodeUUID)
                {
                    desti = i;
                }
            }

            if (sourcei == -1 || desti == -1)
            {
                return false;
            }

            // A second reference to the node is inserted first, and then the original is removed.
            object o = bookMarkAl[sourcei];

            if (isBefore)
            {
                bookMarkAl.Insert(desti, o);
            }
            else
            {
                if (desti < bookMarkAl.Count - 1)
                {
                    bookMarkAl.Insert(desti + 1, o);
                }
                else
                {
                    bookMarkAl.Add(o);
                }
            }

            // Insertion shifts the original only when it sat at or after desti. With [A,B,C],
            // moving C before A gives [C,A,B,C], and removing index 3 leaves [C,A,B]. Moving A
            // after C gives [A,B,C,A], and removing index 0 leaves [B,C,A].
            if (sourcei < desti)
            {
                bookMarkAl.RemoveAt(sourcei);
            }
            else
            {
                bookMarkAl.RemoveAt(sourcei + 1);
            }

            return true;
        }


        /// <summary>
        /// 在书签目录下创建文件夹
        /// </summary>
        /// <param name="mobileDirPath">在手机端的路径</param>
        /// <returns></returns>
        public bool CreateFolder(string mobileDirPath)
        {
            // Returns false when the folder already exists as well as when creation fails.
            mobileDirPath = mobileDirPath.TrimEnd('\\') + "\\";

            if (!DirectoryDevice.Exists(mobileDirPath) && DirectoryDevice.Create(mobileDirPath))
            {
                return true;
            }

            return false;
        }


        /// <summary>
        /// 手机文件夹重命名
        /// </summary>
        /// <param name="mobileSourceDirPath"></param>
        /// <param name="mobileDestDirPath"></param>
        /// <returns></returns>
        private bool RenameFolder(string mobileSourceDirPath, string mobileDestDirPath)
        {
            //文件夹路径不带有\\，因此先得到文件名
            mobileSourceDirPath = mobileSourceDirPath.TrimEnd('\\');

            // Rename takes only the new name, so the destination is cut down to its last segment:
            // "\Fav\New\" gives "New". The source keeps its full path.
            mobileDestDirPath = mobileDestDirPath.TrimEnd('\\');
            mobileDestDirPath = mobileDestDirPath.Substring(mobileDestDirPath.LastIndexOf('\\') + 1);

            if (DirectoryDevice.Exists(mobileSourceDirPath) && DirectoryDevice.Rename(mobileSourceDirPath, mobileDestDirPath))
            {
                return true;
            }

            return false;
        }


        /// <summary>
        ///在书签目录下创建书签文件
        /// </summary>
        /// <param name="mobileFilePath"></param>
        /// <param name="url"></param>
        /// <returns></returns>
        public bool CreateBookMark(string mobileFilePath, string url)
        {
            // One fixed local file is overwritten on each call, then copied to the device. Copying
            // is refused if the device file already exists.
            string LocalFile = PublicModule.gstrAppFolder + "Favorites.url";
            if (CreateShortCut(LocalFile, url))
            {
                //拷贝PC端文件到手机
                if (!FileDevice.Exists(mobileFilePath) && fileHelper.CopyToDevice(LocalFile, mobileFilePath))
                {
                    return true;
                }
            }

            return false;
        }


        /// <summary>
        /// 更改手机文件地址 
        /// </summary>
        /// <param name="oldMobileFile"></param>
        /// <param name="newMobileFile"></param>
        /// <param name="url"></param>
        /// <returns></returns>
        private bool UpdateBookMark(string oldMobileFile, string newMobileFile, string url)
        {
            //删除老的
            if (FileDevice.Exists(oldMobileFile) && FileDevice.Delete(oldMobileFile))
            {
                // Deleting comes first because CreateBookMark refuses an existing target, which
                // matters when the old and new paths are the same.
                return this.CreateBookMark(newMobileFile, url);
            }

            return false;
        }



        /****************************************拷贝路径函数(添加书签目录下移动文件/文件夹到指定目录下)******************************************/

        /// <summary>
        /// 在书签目录下移动文件
        /// </summary>
        /// <param name="mobileDestPath"></param>
        /// <param name="mobileSourcePath"></param>
        /// <returns></returns>
        private bool MoveBookMark(string mobileDestPath, string mobileSourcePath)
        {
            // The destination comes first in the arguments. Identical paths return false, which
            // updateNode treats as a failed move.
            if (mobileDestPath != mobileSourcePath)
            {
                mobileDestPath = mobileDestPath.TrimEnd('\\');
                mobileSourcePath = mobileSourcePath.TrimEnd('\\');

                if (FileDevice.Move(mobileSourcePath, mobileDestPath))
                {
                    return true;
                }
            }

            return false;
        }


        /// <summary>
        /// 在书签目录下移动目录
        /// </summary>
        /// <param name="mobileDestPath"></param>
        /// <param name="rootNode"></param>
        /// <returns></returns>
        private bool MovePhoneDir(string mobileDestPath, BookMarksNode rootNode, BookMarkManage book)
        {
            // Leaves are moved file by file to dest\Title.url. Folders are recreated as
            // dest\Title, stored through book.updateNode with flag 0 (a list-only replace), and
            // then their children are processed with the new folder path. Moving "Work" with child
            // "Mail" into "\Fav\Archive\" gives "\Fav\Archive\Work\" and
            // "\Fav\Archive\Work\Mail.url". The results of the device calls are not checked, and
            // the method returns true.
            mobileDestPath = mobileDestPath.TrimEnd('\\') + "\\";

            if (rootNode.BookmarkType == WebBookmarkType.WebBookmarkTypeLeaf)
            {
                MoveBookMark(mobileDestPath + rootNode.Title + ".url", rootNode.FilePath);
                rootNode.FilePath = mobileDestPath + rootNode.Title + ".url";

                //更新
                book.updateNode(rootNode, "", 0);
            }
            else
            {
                //创建文件夹
                CreateFolder(mobileDestPath + rootNode.Title);

                //目录不用拷贝，只需设置新的路径就好啦
                rootNode.FilePath = mobileDestPath + rootNode.Title + "\\";

                //更新
                book.updateNode(rootNode, "", 0);


                // Children still match because the UUID is unchanged. Each recursive call receives
                // the folder path that was just set.
                ArrayList alChildrenNodes = book.getChildrenNodes(rootNode.WebBookmarkUUID);
                for (int i = 0; i < alChildrenNodes.Count; i++)
                {
                    MovePhoneDir(rootNode.FilePath, (BookMarksNode)alChildrenNodes[i], book);
                }
            }

            return true;
        }


        #endregion 



        #region 辅助函数


        /// <summary>
        /// 判断手机端文件夹/文件是否存在和删除
        /// </summary>
        /// <param name="mobileFilePath"></param>
        /// <returns></returns>
        private bool DeleteMobilePath(string mobileFilePath)
        {
            //判断文件是否存在
            if (FileDevice.Exists(mobileFilePath))
            {
                //手机端删除操作
                if (FileDevice.Delete(mobileFilePath))
                {
                    return true;
                }
            }
            return false;
        }


        /// <summary>
        /// 手机文件拷贝到本地并读出URL地址
        /// </summary>
        /// <param name="mobileFilePath"></param>
        /// <returns></returns>
        public string GetMobileShortCutUrl(string mobileFilePath)
        {
            // Copies to a fixed temporary file, overwritten on each call, then reads its URL key.
            // Returns an empty string when the device file is missing or the copy fails.
            string sourceFilePath = PublicModule.gstrAppFolder + "FavoritesTemp.url";

            if (FileDevice.Exists(mobileFilePath) && fileHelper.CopyFromDevice(mobileFilePath, sourceFilePath))
            {
                return this.getShortCutUrl(sourceFilePath);
            }

            return string.Empty;
        }


        /// <summary>
        /// 获取快捷方式对应的目标URL
        /// </summary>
        /// <param name="filePath"></param>
        /// <returns></returns>
        private string getShortCutUrl(string filePath)
        {
            // Reads key URL in section InternetShortcut, the format that CreateShortCut writes.
            return IniClass.GetIniSectionKey("InternetShortcut", "URL", filePath);
        }


        /// <summary>
        /// 创建快捷方式
        /// </summary>
        /// <param name="filePath"></param>
        /// <param name="url"></param>
        /// <returns></returns>
        private bool CreateShortCut(string filePath, string url)
        {
            // An empty path or a blank URL returns false, and so does any exception while writing.
            // The false argument makes the writer overwrite rather than append.
            if (filePath != string.Empty && url.Trim() != string.Empty)
            {
                try
                {
                    // CheckPath cleans only the file-name part of the path.
                    using (StreamWriter sw = new StreamWriter(this.CheckPath(filePath), false, Encoding.Default))
                    {
                        // Writes a two-line INI file: a section header, then URL= followed by the
                        // address.
                        sw.Write("[InternetShortcut]\r\nURL=" + url);
                        sw.Flush();
                        sw.Close();
                    }
                }
                catch
                {
                    return false;
                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// CheckPath(源文件名检测)
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        private string CheckPath(string path)
        {
            string CheckFileName;
            // The split is at the last backslash. The folder part keeps its trailing backslash,
            // and with no backslash LastIndexOf gives -1, so the whole string is the name and the
            // folder part is empty.
            CheckFileName = path.Substring(path.LastIndexOf("\\") + 1);
            path = path.Substring(0, path.LastIndexOf("\\") + 1);
            //将文件名内的非法字符全部替换为 _
            CheckFileName = CheckFileName.Replace("\\", "_").Replace("/", "_").Replace(":", "_").Replace("*", "_").Replace("?", "_").Replace("\"", "_").Replace("<", "_").Replace(">", "_").Replace("|", "_").Replace("\t", "_").Replace("\n", "_").Replace("\r", "_");
            // Example: "C:\App\a?b.url" becomes "C:\App\a_b.url".
            return path + CheckFileName;
        }

        #endregion 

    }
}
