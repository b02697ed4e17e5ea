/*
 * Binds one event of an MSHTML element to an object a property grid can show. The event enum names
 * an attribute on the element, and Value reads and writes that attribute directly. A value written
 * through this object is also kept in memory, and is returned when reading the element throws.
 */
namespace wEditor {
    using mshtml;
    using System;
    using System.ComponentModel;
    using Event = wEditor.HtmlClass.HTEnum.Event;
    
    
    public class HTMLEvent {
        
        private Event _eventname;
        
        private string _eventvalue;
        
        private string _name;
        
        private IHTMLElement _element;
        
        /// <summary>
        /// Hidden from property grids. The constructor fills it with the event's enum name.
        /// </summary>
        [BrowsableAttribute(false)]
        public string Name {
            get {
                return this._name;
            }
            set {
                this._name = value;
            }
        }
        
        public HTMLEvent(Event evename, string evevalue, IHTMLElement element) {
            // Set first, so the value below is written to the element.
            _element = element;
            // The event must be set before the value, because the value's attribute name comes
            // from it.
            this.eventname = evename;
            this.eventValue = evevalue;
            this.Name = evename.ToString();
        }
        
        [DisplayNameAttribute("Event")]
        public Event eventname {
            get;
            set;
        }
        
        [DisplayNameAttribute("Value")]
        public string eventValue {
            get {
                try {
                    // Reads the live attribute, so changes made on the element itself are seen
                    // here.
                    return _element.getAttribute(eventname.ToString(), 0);
                }
                catch (System.Exception) {
                    return _eventvalue;
                }
            }
            set {
                // A failed write throws to the caller, leaving both the element and the
                // remembered value unchanged.
                _element.setAttribute(eventname.ToString(), value, 1);
                _eventvalue = value;
            }
        }
    }
}
