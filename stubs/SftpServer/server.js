// Stand-in for the soil lab's SFTP server (the order and result exchange of ImExport
// Valnonia.ValnoniaFtpClient), which cannot be had here. For the tests only: an SFTP server on a
// free loopback port that takes any login and serves the folder given as its argument as "/"
// (listing, folders, reading, writing, renaming and deleting files). It prints its port as its
// first line and ends when its standard input closes.
'use strict';
const fs = require('fs');
const path = require('path');
const crypto = require('crypto');
const { Server, utils: { sftp: { STATUS_CODE, flagsToString } } } = require('ssh2');

const root = path.resolve(process.argv[2]);
const hostKey = crypto.generateKeyPairSync('rsa', { modulusLength: 2048 })
  .privateKey.export({ type: 'pkcs1', format: 'pem' });
const norm = (p) => path.posix.normalize('/' + p).replace(/(.)\/$/, '$1');
const local = (p) => path.join(root, norm(p));
const attrs = (s) => ({ mode: s.mode, size: s.size, uid: 0, gid: 0, atime: s.atimeMs / 1000 | 0, mtime: s.mtimeMs / 1000 | 0 });

new Server({ hostKeys: [hostKey] }, (client) => {
  client.on('authentication', (ctx) => ctx.accept());
  client.on('error', () => {});
  client.on('ready', () => client.on('session', (accept) => accept().on('sftp', (accept) => {
    const sftp = accept();
    const handles = new Map();
    let next = 0;
    const handle = (v) => { const h = Buffer.alloc(4); h.writeUInt32BE(++next); handles.set(next, v); return h; };
    const get = (h) => handles.get(h.readUInt32BE(0));
    const run = (id, f) => { try { f(); sftp.status(id, STATUS_CODE.OK); } catch { sftp.status(id, STATUS_CODE.FAILURE); } };
    const stat = (id, p) => fs.existsSync(p) ? sftp.attrs(id, attrs(fs.statSync(p))) : sftp.status(id, STATUS_CODE.NO_SUCH_FILE);
    sftp.on('REALPATH', (id, p) => sftp.name(id, [{ filename: norm(p), longname: norm(p), attrs: {} }]));
    sftp.on('STAT', (id, p) => stat(id, local(p)));
    sftp.on('LSTAT', (id, p) => stat(id, local(p)));
    sftp.on('FSTAT', (id, h) => sftp.attrs(id, attrs(fs.fstatSync(get(h).fd))));
    sftp.on('OPENDIR', (id, p) => {
      const d = local(p);
      if (!fs.existsSync(d) || !fs.statSync(d).isDirectory()) return sftp.status(id, STATUS_CODE.NO_SUCH_FILE);
      sftp.handle(id, handle({ dir: d, names: fs.readdirSync(d) }));
    });
    sftp.on('READDIR', (id, h) => {
      const v = get(h);
      if (!v.names.length) return sftp.status(id, STATUS_CODE.EOF);
      sftp.name(id, v.names.splice(0).map((n) => ({ filename: n, longname: n, attrs: attrs(fs.statSync(path.join(v.dir, n))) })));
    });
    sftp.on('OPEN', (id, p, flags) => {
      try { sftp.handle(id, handle({ fd: fs.openSync(local(p), flagsToString(flags)) })); } catch { sftp.status(id, STATUS_CODE.NO_SUCH_FILE); }
    });
    sftp.on('READ', (id, h, offset, length) => {
      const b = Buffer.alloc(length);
      const n = fs.readSync(get(h).fd, b, 0, length, offset);
      n ? sftp.data(id, b.subarray(0, n)) : sftp.status(id, STATUS_CODE.EOF);
    });
    sftp.on('WRITE', (id, h, offset, data) => run(id, () => fs.writeSync(get(h).fd, data, 0, data.length, offset)));
    sftp.on('CLOSE', (id, h) => run(id, () => { const v = get(h); if (v.fd !== undefined) fs.closeSync(v.fd); }));
    sftp.on('MKDIR', (id, p) => run(id, () => fs.mkdirSync(local(p))));
    sftp.on('RENAME', (id, from, to) => run(id, () => fs.renameSync(local(from), local(to))));
    sftp.on('REMOVE', (id, p) => run(id, () => fs.unlinkSync(local(p))));
  })));
}).listen(0, '127.0.0.1', function () {
  console.log(this.address().port);
  process.stdin.on('end', () => process.exit(0)).resume();
});
