using System.Windows.Forms;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Pořadí ikon v ImageListu stromu (viz CtlSkenovna2 konstruktor a TreeNodeType)
    /// </summary>
    public enum ScanItemsImageIndex : int
    {
        iBatch = 0,
        iNoWorkingDocumentNotSave = 2,
        iNoWorkingDocumentSave = 3,
        iDocumentWorking = 4,
        iDocumentWorkingSave = 5,
        iPostCardNotWorking = 6,
        iPostCard = 7,
        iPostCardNotWorkingSave = 8,
        iPostCardSave = 9,
        iPage = 10
    }

    /// <summary>
    /// Uzel stromu, který nese položku dávky (dávku, dokument nebo stránku)
    /// </summary>
    public class ScanTreeNode : TreeNode
    {
        private TScanItem scanItem;

        public ScanTreeNode(TScanItem item, string text)
            : base(text)
        {
            scanItem = item;
        }

        public TScanItem ScanItem
        {
            get { return scanItem; }
        }
    }
}
