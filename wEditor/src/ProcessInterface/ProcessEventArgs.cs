/*
 * Carries an optional text payload and an optional numeric code with a process event; Code is
 * nullable, so a code never set stays null rather than zero.
 */
using System;

namespace ProcessInterface {

    public class ProcessEventArgs : EventArgs {

        public ProcessEventArgs() {
        }

        public ProcessEventArgs(string content) {
            this.Content = content;
        }

        public ProcessEventArgs(int code) {
            this.Code = code;
        }

        public ProcessEventArgs(string content, int code) {
            this.Content = content;
            this.Code = code;
        }

        public string Content { get; private set; }
        public int? Code { get; private set; }

    }

}
