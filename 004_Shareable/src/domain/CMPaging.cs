using System;
using System.Linq;

namespace Shareable.domain {
    /// <summary>
    /// For all those		
    /// paged lists... CMPaging`T` to the rescue!
    /// </summary>
    [Serializable()]
    public class CMPaging<T> {

        private T[] _items = new T[] { };
        private int _numPerPage;
        private int _numPages;
        private int _totalCount;
        private int _currentPage;
        private int _numStart;
        private int _numEnd;

        public CMPaging(T[] items, int currentPage, int numPerPage) {

            var totalCount = items.Length;
            var numPages = (int)Math.Ceiling((double)totalCount / (double)numPerPage);
            if (numPages < currentPage) {
                currentPage = numPages;
            }
            var numStart = currentPage * numPerPage - numPerPage + 1;
            var numEnd = currentPage * numPerPage;
            if (numEnd > totalCount) {
                numEnd = totalCount;
            }

            this.setItems(items.Skip(numStart - 1).Take(numEnd - numStart + 1).ToArray());
            this.setTotalCount(totalCount);
            this.setNumPerPage(numPerPage);
            this.setNumEnd(numEnd);
            this.setNumStart(numStart);
            this.setNumPages(numPages);
            this.setCurrentPage(currentPage);
        }
        public T[] items {
            get {
                return this.getItems();
            }
            private set {
            }
        }
        public T[] getItems() {
            return this._items;
        }
        private void setItems(T[] items) {
            this._items = items;
        }
        public int numPerPage {
            get {
                return this.getNumPerPage();
            }
            private set {
            }
        }
        public int getNumPerPage() {
            return this._numPerPage;
        }
        private void setNumPerPage(int numPerPage) {
            this._numPerPage = numPerPage;
        }
        public int numPages {
            get {
                return this.getNumPages();
            }
            private set {
            }
        }
        public int getNumPages() {
            return this._numPages;
        }
        private void setNumPages(int numPages) {
            this._numPages = numPages;
        }

        /// <summary>
        /// The actual number of items within _items
        /// </summary>
        public int numCount {
            get {
                return this.getNumCount();
            }
        }
        /// <summary>
        /// Gets the actual number of items within _items
        /// </summary>
        public int getNumCount() {
            return this._items.Length;
        }

        /// <summary>
        /// The number of items in the list passed to the constructor of CMPaging
        /// </summary>
        public int totalCount {
            get {
                return this.getTotalCount();
            }
        }
        /// <summary>
        /// Gets the number of items in the list passed to the constructor of CMPaging
        /// </summary>
        public int getTotalCount() {
            return this._totalCount;
        }
        private void setTotalCount(int totalCount) {
            this._totalCount = totalCount;
        }

        /// <summary>
        /// The current Page that CMPaging represents
        /// </summary>
        public int currentPage {
            get {
                return this.getCurrentPage();
            }
        }
        /// <summary>
        /// Returns the current Page that CMPaging represents
        /// </summary>
        public int getCurrentPage() {
            return this._currentPage;
        }
        private void setCurrentPage(int currentPage) {
            this._currentPage = currentPage;
        }

        /// <summary>
        /// The start item number the page represents
        /// </summary>
        public int numStart {
            get {
                return this.getNumStart();
            }
        }
        /// <summary>
        /// alias get___ for the numStart
        /// </summary>
        public int getNumStart() {
            return this._numStart;
        }
        private void setNumStart(int numStart) {
            this._numStart = numStart;
        }

        /// <summary>
        /// end  item number the page represents
        /// </summary>
        public int numEnd {
            get {
                return this.getNumEnd();
            }
        }
        /// <summary>
        /// alias get___ for the numEnd
        /// </summary>
        public int getNumEnd() {
            return this._numEnd;
        }
        private void setNumEnd(int numEnd) {
            this._numEnd = numEnd;
        }
    }
}
