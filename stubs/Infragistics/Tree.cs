// Stand-in for the Infragistics WinForms controls: UltraTree on the WinForms TreeView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
    public enum SelectType { Default, None, Single, SingleAutoDrag, Extended, ExtendedAutoDrag }
    public enum ShowExpansionIndicator { Default, Always, Never, CheckOnExpand, CheckOnDisplay }
    public enum ViewStyle { Default, Standard, OutlookExpress, Grid, FreeForm }

    /// <summary>
    /// This stub reads only SelectionType, and only from the tree's Override. LabelEdit,
    /// ShowExpansionIndicator and the node appearances have no effect here, and a node's own
    /// Override is never read, unlike Infragistics.
    /// </summary>
    public class Override
    {
        public DefaultableBoolean LabelEdit { get; set; }
        public SelectType SelectionType { get; set; }
        public ShowExpansionIndicator ShowExpansionIndicator { get; set; }
        public Appearance NodeAppearance { get; set; } = new Appearance();
        public Appearance ExpandedNodeAppearance { get; set; } = new Appearance();
    }

    public class ExpansionIndicatorUIElement : UIElement
    {
        public ExpansionIndicatorUIElement(UltraTreeNode node) : base(node) { }
    }

    public class SelectedNodesCollection : IEnumerable
    {
        internal readonly List<UltraTreeNode> List = new List<UltraTreeNode>();
        public int Count => List.Count;
        public UltraTreeNode this[int index] => List[index];
        public void Clear() => List.Clear();
        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public class SelectEventArgs : EventArgs
    {
        public SelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; }
    }
    public class BeforeSelectEventArgs : CancelEventArgs
    {
        public BeforeSelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; }
    }
    public class CancelableNodeEventArgs : CancelEventArgs
    {
        public CancelableNodeEventArgs(UltraTreeNode node) { TreeNode = node; }
        public UltraTreeNode TreeNode { get; }
    }
    public delegate void AfterNodeSelectEventHandler(object sender, SelectEventArgs e);
    public delegate void BeforeNodeSelectEventHandler(object sender, BeforeSelectEventArgs e);
    public delegate void BeforeNodeChangedEventHandler(object sender, CancelableNodeEventArgs e);

    /// <summary>Images shown left of a node's text; the first goes into the tree's ImageList.</summary>
    public class LeftImagesCollection : IEnumerable
    {
        readonly UltraTreeNode node;
        readonly List<object> list = new List<object>();
        internal LeftImagesCollection(UltraTreeNode node) { this.node = node; }
        public object Tag { get; set; }
        public int Count => list.Count;
        public object this[int index] { get => list[index]; set { if (index == list.Count) list.Add(value); else list[index] = value; node.ApplyImage(); } }
        public int Add(object image) { list.Add(image); node.ApplyImage(); return list.Count - 1; }
        public void Clear() { list.Clear(); node.ApplyImage(); }
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class TreeNodesCollection : IEnumerable
    {
        readonly TreeNodeCollection nodes;
        internal TreeNodesCollection(TreeNodeCollection nodes) { this.nodes = nodes; }
        public int Count => nodes.Count;
        public UltraTreeNode this[int index] => (UltraTreeNode)nodes[index];
        public UltraTreeNode this[string key] => (UltraTreeNode)nodes[key];
        public object[] All => nodes.Cast<object>().ToArray();
        public UltraTreeNode Add() => Add(new UltraTreeNode());
        public UltraTreeNode Add(string key) => Add(new UltraTreeNode(key, key));
        public UltraTreeNode Add(string key, string text) => Add(new UltraTreeNode(key, text));
        public UltraTreeNode Add(UltraTreeNode node) { nodes.Add(node); node.ApplyImage(); return node; }
        public void Remove(UltraTreeNode node) => node.Remove();
        public void Clear() => nodes.Clear();
        public NodeEnumerator GetEnumerator() => new NodeEnumerator(nodes.GetEnumerator());
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class NodeEnumerator : IEnumerator
    {
        readonly IEnumerator inner;
        internal NodeEnumerator(IEnumerator inner) { this.inner = inner; }
        public UltraTreeNode Current => (UltraTreeNode)inner.Current;
        object IEnumerator.Current => inner.Current;
        public bool MoveNext() => inner.MoveNext();
        public void Reset() => inner.Reset();
    }

    public class UltraTreeNode : TreeNode
    {
        public UltraTreeNode() : this(null, "") { }
        public UltraTreeNode(string key) : this(key, key) { }
        public UltraTreeNode(string key, string text) : base(text ?? "")
        {
            Name = key ?? "";
            Nodes = new TreeNodesCollection(base.Nodes);
            LeftImages = new LeftImagesCollection(this);
        }
        public string Key { get => Name; set => Name = value; }
        public object DataKey { get; set; }
        public new TreeNodesCollection Nodes { get; }
        public LeftImagesCollection LeftImages { get; }
        public Override Override { get; } = new Override();
        public bool HasNodes => base.Nodes.Count > 0;
        public new UltraTreeNode Parent => base.Parent as UltraTreeNode;
        public new UltraTreeNode NextVisibleNode => base.NextVisibleNode as UltraTreeNode;
        public UltraTree Control => TreeView as UltraTree;
        public bool Expanded { get => IsExpanded; set { if (value) Expand(); else Collapse(); } }
        /// <summary>
        /// Visible is only stored, and the node stays shown, unlike Infragistics, which hides a
        /// node whose Visible is false.
        /// </summary>
        public bool Visible { get; set; } = true;
        public bool Selected
        {
            get => Control != null && Control.SelectedNodes.List.Contains(this);
            set => Control?.SetSelected(this, value);
        }
        public void BringIntoView() => EnsureVisible();

        internal void ApplyImage()
        {
            var tree = TreeView;
            // A node not yet in a tree gets no image here. Nodes.Add applies it when the node
            // itself is added, but children put under the node before that are not revisited.
            if (tree == null || LeftImages.Count == 0) return;
            // Only the first left image is drawn, scaled to the ImageList size, whereas
            // Infragistics draws each left image in turn before the text.
            var img = LeftImages[0] as Image;
            if (img == null) return;
            if (tree.ImageList == null)
            {
                // Index 0 stays blank: nodes without an image show it.
                tree.ImageList = new ImageList { ColorDepth = ColorDepth.Depth32Bit };
                tree.ImageList.Images.Add(new Bitmap(16, 16));
            }
            int i = -1;
            for (int k = 0; k < tree.ImageList.Images.Count; k++) if (ReferenceEquals(tree.ImageList.Images[k].Tag, img)) i = k;
            if (i < 0)
            {
                var copy = new Bitmap(img, tree.ImageList.ImageSize) { Tag = img };
                tree.ImageList.Images.Add(copy);
                i = tree.ImageList.Images.Count - 1;
            }
            ImageIndex = SelectedImageIndex = i;
        }
    }

    /// <summary>The tree; selection is kept as a list so several nodes can be selected.</summary>
    public class UltraTree : TreeView, ISupportInitialize
    {
        bool raising;
        public UltraTree()
        {
            Nodes = new TreeNodesCollection(base.Nodes);
            UIElement = new UIElement { HitTest = HitTestElement };
            HideSelection = false;
        }
        public new TreeNodesCollection Nodes { get; }
        public SelectedNodesCollection SelectedNodes { get; } = new SelectedNodesCollection();
        public Override Override { get; set; } = new Override();
        public ViewStyle ViewStyle { get; set; }
        public new UIElementBorderStyle BorderStyle { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public bool IsUpdating { get; private set; }
        public UIElement UIElement { get; }

        public new event AfterNodeSelectEventHandler AfterSelect;
        public new event BeforeNodeSelectEventHandler BeforeSelect;
        public new event BeforeNodeChangedEventHandler BeforeExpand;

        public new void BeginUpdate() { IsUpdating = true; base.BeginUpdate(); }
        public new void EndUpdate() { base.EndUpdate(); IsUpdating = false; }
        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>
        /// ActiveNode is the WinForms SelectedNode here. Setting it selects the node, resets
        /// SelectedNodes to it and raises the select events, whereas Infragistics keeps the active
        /// node apart from the selection.
        /// </summary>
        public UltraTreeNode ActiveNode { get => SelectedNode as UltraTreeNode; set => SelectedNode = value; }

        public UltraTreeNode GetNodeByKey(string key) => base.Nodes.Find(key, true).FirstOrDefault() as UltraTreeNode;
        public UltraTreeNode GetNodeFromPoint(Point point) => GetNodeAt(point) as UltraTreeNode;

        UIElement HitTestElement(Point p)
        {
            var h = HitTest(p);
            if (h.Node == null) return null;
            return h.Location == TreeViewHitTestLocations.PlusMinus ? new ExpansionIndicatorUIElement((UltraTreeNode)h.Node) : new UIElement(h.Node);
        }

        internal void SetSelected(UltraTreeNode node, bool value)
        {
            var next = new SelectedNodesCollection();
            bool extended = Override.SelectionType == SelectType.Extended || Override.SelectionType == SelectType.ExtendedAutoDrag;
            if (extended) next.List.AddRange(SelectedNodes.List);
            if (value) { if (!next.List.Contains(node)) next.List.Add(node); if (!extended) next.List.RemoveAll(n => n != node); }
            else next.List.Remove(node);
            ChangeSelection(next);
        }

        void ChangeSelection(SelectedNodesCollection next)
        {
            if (next.List.SequenceEqual(SelectedNodes.List)) return;
            var before = new BeforeSelectEventArgs(next);
            BeforeSelect?.Invoke(this, before);
            if (before.Cancel) return;
            SelectedNodes.List.Clear();
            SelectedNodes.List.AddRange(next.List);
            raising = true;
            try { if (next.Count > 0) base.SelectedNode = next.List[next.Count - 1]; } finally { raising = false; }
            AfterSelect?.Invoke(this, new SelectEventArgs(next));
        }

        protected override void OnBeforeSelect(TreeViewCancelEventArgs e)
        {
            base.OnBeforeSelect(e);
            if (raising || !(e.Node is UltraTreeNode n)) return;
            var next = new SelectedNodesCollection();
            next.List.Add(n);
            var before = new BeforeSelectEventArgs(next);
            BeforeSelect?.Invoke(this, before);
            e.Cancel = before.Cancel;
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            if (raising || !(e.Node is UltraTreeNode n)) return;
            // A mouse or keyboard selection always replaces the list with one node, even in
            // Extended mode, so Ctrl- and Shift-clicks do not add nodes as in Infragistics. Only
            // setting Selected builds a multi-node selection.
            SelectedNodes.List.Clear();
            SelectedNodes.List.Add(n);
            var now = new SelectedNodesCollection();
            now.List.Add(n);
            AfterSelect?.Invoke(this, new SelectEventArgs(now));
        }

        protected override void OnBeforeExpand(TreeViewCancelEventArgs e)
        {
            base.OnBeforeExpand(e);
            if (!(e.Node is UltraTreeNode n)) return;
            var a = new CancelableNodeEventArgs(n);
            BeforeExpand?.Invoke(this, a);
            e.Cancel = a.Cancel;
        }
    }
}
