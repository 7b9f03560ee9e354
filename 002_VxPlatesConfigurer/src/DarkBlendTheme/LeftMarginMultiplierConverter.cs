/*
 * Turns a TreeViewItem into a Thickness with only a left margin, sized to how deeply the item is
 * nested, so tree rows can be indented. The depth is found by climbing the visual tree from the
 * item to the nearest enclosing TreeViewItem, and doing that again until none is left. For
 * example, with Length 19 an item two levels down gets a left margin of 38.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace DarkBlendTheme
{
    public class LeftMarginMultiplierConverter : System.Windows.Data.IValueConverter
    {
        /// <summary>
        /// Indent in device-independent units added for each nesting level; it defaults to 0, which
        /// gives no indent at any depth.
        /// </summary>
        public double Length { get; set; }

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var item = value as System.Windows.Controls.TreeViewItem;
            if (item == null)
                return new System.Windows.Thickness(0);

            // Top-level items have depth 0 and so no indent.
            return new System.Windows.Thickness(Length * item.GetDepth(), 0, 0, 0);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }


    public static class TreeViewItemExtensions
    {
        public static int GetDepth(this System.Windows.Controls.TreeViewItem item)
        {
            System.Windows.Controls.TreeViewItem parent;
            // The loop body returns on its first pass, so this is recursion: the depth is one more
            // than the parent's depth.
            while ((parent = GetParent(item)) != null)
            {
                return GetDepth(parent) + 1;
            }
            return 0;
        }

        private static System.Windows.Controls.TreeViewItem GetParent(System.Windows.Controls.TreeViewItem item)
        {
            DependencyObject parent = VisualTreeHelper.GetParent(item);
            // Climbing also stops at a TreeView, so the search ends at the tree's root rather than
            // going on up the window; a TreeView fails the cast below and yields null, the same as
            // running off the top of the tree.
            while (!(parent is System.Windows.Controls.TreeViewItem || parent is System.Windows.Controls.TreeView))
            {
                if (parent == null)
                    return null;

                parent = VisualTreeHelper.GetParent(parent);
            }
            return parent as System.Windows.Controls.TreeViewItem;
        }
    }
}
