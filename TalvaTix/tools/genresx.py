#!/usr/bin/env python3
# Run: python3 TalvaTix/tools/genresx.py TalvaTix
# Writes a .resx beside each form whose designer reads resources (resources.GetObject/GetString("X")),
# and My Project/Resources.resx, with blank 1x1 placeholder art under the names asked for.
import base64, re, struct, zlib, glob, os, sys
src = sys.argv[1]

def png1():
    raw = b'\x00\x00\x00\x00\x00'  # filter byte + one transparent RGBA pixel
    def chunk(t, d): return struct.pack('>I', len(d)) + t + d + struct.pack('>I', zlib.crc32(t + d) & 0xffffffff)
    return (b'\x89PNG\r\n\x1a\n' + chunk(b'IHDR', struct.pack('>IIBBBBB', 1, 1, 8, 6, 0, 0, 0))
            + chunk(b'IDAT', zlib.compress(raw)) + chunk(b'IEND', b''))

def ico1():
    bmp = struct.pack('<IiiHHIIiiII', 40, 1, 2, 1, 32, 0, 8, 0, 0, 0, 0) + b'\x00' * 4 + b'\x00' * 4
    return struct.pack('<HHH', 0, 1, 1) + struct.pack('<BBBBHHII', 1, 1, 0, 0, 1, 32, len(bmp), 22) + bmp

HEAD = '''<?xml version="1.0" encoding="utf-8"?>
<root>
  <resheader name="resmimetype"><value>text/microsoft-resx</value></resheader>
  <resheader name="version"><value>2.0</value></resheader>
  <resheader name="reader"><value>System.Resources.ResXResourceReader, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
  <resheader name="writer"><value>System.Resources.ResXResourceWriter, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
'''
BIN = '  <data name="%s" type="System.Drawing.%s, System.Drawing" mimetype="application/x-microsoft.net.object.bytearray.base64">\n    <value>%s</value>\n  </data>\n'
STR = '  <data name="%s" xml:space="preserve">\n    <value />\n  </data>\n'

def write(path, names):
    body = ''
    for n, kind in sorted(names.items()):
        if kind == 'String': body += STR % n
        else: body += BIN % (n, kind, base64.b64encode(ico1() if kind == 'Icon' else png1()).decode())
    open(path, 'w', newline='\n').write(HEAD + body + '</root>\n')

forms = {}
for f in glob.glob(os.path.join(src, '*.vb')):
    t = open(f, encoding='utf-8', errors='replace').read()
    m = re.search(r'ComponentResourceManager\(GetType\((\w+)\)\)', t)
    if not m: continue
    names = forms.setdefault(m.group(1), {})
    for call, n in re.findall(r'resources\.(GetObject|GetString)\("([^"]+)"\)', t):
        names[n] = 'String' if call == 'GetString' else ('Icon' if n.endswith('.Icon') else 'Bitmap')
for cls, names in forms.items():
    write(os.path.join(src, cls + '.resx'), names)
    print(cls, len(names))
my = {}
for f in glob.glob(os.path.join(src, '*.vb')):
    for n in re.findall(r'My\.Resources\.Resources\.(\w+)', open(f, encoding='utf-8', errors='replace').read()):
        my[n] = 'Bitmap'
write(os.path.join(src, 'My Project', 'Resources.resx'), my)
print('My Project/Resources', sorted(my))
