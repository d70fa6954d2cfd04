#!/usr/bin/env python3
"""Writes the message file ScanViewerMsg.ita from its readable list (ScanViewerMsg.txt):
   python3 ScanViewerMsg.py ScanViewerMsg.txt ScanViewerMsg.ita
The file is read by ScanIns's Utilities.DPMsgRead and the Viewer's UtilityU.DPMsgRead: a table of 4-byte entries,
entry n at byte n*4 (bytes 0-2 the text's offset, low byte first; byte 3 its length), then the texts in Latin-1.
A number the list leaves out has an empty entry."""
import sys

messages = {}
with open(sys.argv[1], encoding='utf-8') as lines:
    for line in lines:
        line = line.rstrip('\r\n')
        if line and not line.startswith('#'):
            number, _, text = line.split('\t', 2)
            messages[int(number)] = text.encode('latin-1')

table = bytearray(4 * (max(messages) + 1))
texts = bytearray()
for number, text in sorted(messages.items()):
    if len(text) > 255:
        sys.exit('message %d is longer than 255 bytes' % number)
    offset = len(table) + len(texts)
    table[4 * number:4 * number + 4] = offset.to_bytes(3, 'little') + bytes([len(text)])
    texts += text
with open(sys.argv[2], 'wb') as out:
    out.write(table + texts)
