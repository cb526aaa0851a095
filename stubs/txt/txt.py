"""Stand-in for the fischertechnik TXT controller with the printer on it, as ftPrinterFace drives
it over SSH: the login shell with the commands that the program sends, the controller's Python
console with the stand-in ftrobopy module (ftrobopy.py beside this file), and SFTP.

    python3 txt.py FOLDER HOSTNAME DEVICENAME ROBOPRO_PASSWORD ROOT_PASSWORD

It listens on 127.0.0.1 port 22. FOLDER stands for the controller's "/". Every shell command and
console line that it runs is printed to its standard output.
"""
import asyncio
import code
import contextlib
import io
import os
import posixpath
import shlex
import socket
import struct
import sys

import asyncssh

import ftrobopy

ESC = '\x1b'
HOMES = {'ROBOPro': '/opt/knobloch', 'root': '/root'}
PYTHON = '/opt/knobloch/bin/python'
POWER_OFF = '/usr/share/txt-utils/power-off'


def log(user, text):
    print('[%s] %s' % (user, text), flush=True)


def python2_repr(value):
    """Results as the controller's Python 2 console shows them: text as u'...', bytes as '...'."""
    if isinstance(value, str):
        return 'u' + repr(value)
    if isinstance(value, bytes):
        return repr(value)[1:]
    if isinstance(value, tuple):
        items = [python2_repr(v) for v in value]
        return '(' + ', '.join(items) + (',' if len(items) == 1 else '') + ')'
    return repr(value)


class Console(code.InteractiveConsole):
    """The controller's Python console: each line runs as it would there."""

    def __init__(self):
        super().__init__({'__name__': '__console__'})
        self.more = False

    def run(self, line):
        output = io.StringIO()

        def display(value):
            if value is not None:
                output.write(python2_repr(value) + '\n')

        hook = sys.displayhook
        sys.displayhook = display
        try:
            with contextlib.redirect_stdout(output), contextlib.redirect_stderr(output):
                self.more = self.push(line)
        finally:
            sys.displayhook = hook
        return output.getvalue() + ('... ' if self.more else '>>> ')


class Shell(object):
    """One login: the shell, and the Python console once it has been started."""

    def __init__(self, user):
        self.user = user
        self.cwd = HOMES.get(user, '/')
        self.console = None
        self.power_off = False

    @property
    def prompt(self):
        return '# ' if self.user == 'root' else '$ '

    def local(self, path):
        """The file of FOLDER that stands for the controller's path."""
        virtual = posixpath.normpath(posixpath.join(self.cwd, path))
        return virtual, os.path.join(ROOT, virtual.lstrip('/'))

    def run(self, line):
        if self.console is not None:
            log(self.user + ' python', line)
            return self.console.run(line)
        log(self.user + ' shell', line)
        try:
            words = shlex.split(line)
        except ValueError as error:
            return 'sh: %s\n%s' % (error, self.prompt)
        output = self.command(words) if words else ''
        return output + ('' if self.console is not None else self.prompt)

    def command(self, words):
        name, args = words[0], words[1:]
        paths = [a for a in args if not a.startswith('-')]
        if name == 'hostname':
            return HOSTNAME + '\n'
        if name == 'ls':
            return ''.join(self.ls(p) for p in (paths or ['.']))
        if name == 'rm':
            output = ''
            for path in paths:
                local = self.local(path)[1]
                if os.path.isfile(local):
                    os.remove(local)
                else:
                    output += "rm: can't remove '%s': No such file or directory\n" % path
            return output
        if name == 'cd':
            virtual, local = self.local(paths[0] if paths else HOMES.get(self.user, '/'))
            if not os.path.isdir(local):
                return 'sh: cd: can\'t cd to %s\n' % paths[0]
            self.cwd = virtual
            return ''
        if self.local(name)[0] == PYTHON:
            self.console = Console()
            return 'Python %s on linux2 (TXT stand-in)\n>>> ' % sys.version.split()[0]
        if name == POWER_OFF:
            self.power_off = True
            return ''
        return 'sh: %s: not found\n' % name

    def ls(self, path):
        local = self.local(path)[1]
        if os.path.isdir(local):
            names = sorted(os.listdir(local))
        elif os.path.exists(local):
            names = [path]
        else:
            return 'ls: %s: No such file or directory\n' % path
        return ''.join('%s[0;0m%s%s[0m\n' % (ESC, n, ESC) for n in names)


class Server(asyncssh.SSHServer):

    def connection_made(self, conn):
        # Closes with a reset, so that no closed connection holds port 22 from a new start.
        conn.get_extra_info('socket').setsockopt(socket.SOL_SOCKET, socket.SO_LINGER, struct.pack('ii', 1, 0))

    def begin_auth(self, username):
        return True

    def password_auth_supported(self):
        return True

    def validate_password(self, username, password):
        return PASSWORDS.get(username) == password


async def session(process):
    shell = Shell(process.get_extra_info('username'))
    process.stdout.write('Welcome to FT-txt\r\n' + shell.prompt)
    line, last = '', ''
    try:
        while not process.stdin.at_eof():
            data = await process.stdin.read(4096)
            for char in data:
                if char == '\n' and last == '\r':
                    last = ''
                    continue
                last = char
                if char not in '\r\n':
                    line += char
                    continue
                # The echo, the output and the prompt go out in one piece.
                output = line + '\n' + shell.run(line)
                process.stdout.write(output.replace('\n', '\r\n'))
                line = ''
                if shell.power_off:
                    log(shell.user + ' shell', 'power off')
                    POWERED_OFF.set()
                    return
    except (asyncssh.BreakReceived, asyncssh.TerminalSizeChanged, asyncssh.DisconnectError):
        pass
    finally:
        process.exit(0)


async def main():
    key = asyncssh.generate_private_key('ssh-ed25519')
    server = await asyncssh.create_server(
        Server, '127.0.0.1', 22, server_host_keys=[key], process_factory=session,
        sftp_factory=lambda chan: asyncssh.SFTPServer(chan, chroot=ROOT), line_editor=False)
    log('device', 'listening on 127.0.0.1 port 22')
    await POWERED_OFF.wait()
    server.close()


if __name__ == '__main__':
    ROOT = os.path.abspath(sys.argv[1])
    HOSTNAME, ftrobopy.DEVICE_NAME = sys.argv[2], sys.argv[3]
    PASSWORDS = {'ROBOPro': sys.argv[4], 'root': sys.argv[5]}
    ftrobopy.ROOT = ROOT
    for home in HOMES.values():
        os.makedirs(os.path.join(ROOT, home.lstrip('/')), exist_ok=True)
    POWERED_OFF = asyncio.Event()
    asyncio.run(main())
