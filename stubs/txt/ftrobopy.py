"""Stand-in for the ftrobopy module on the fischertechnik TXT controller, with the printer model
built onto it. txt.py serves it to the controller's Python console: only the calls that
ftPrinterFace sends, each working on the one device's state, which every session shares.

The printer: M1 (O1/O2) feeds the paper, forward when O2 is the higher output; M2 (O3/O4) moves
the print head, away from home when O3 is the higher output. The head cannot go back past its
home, where the switch on I1 closes. A pulse on O5 prints a dot, recorded in dots.txt in the
stand-in's folder as "paper head", both in steps. Inputs I2-I8 and the IR remote's numbers come
from inputs.txt in that folder, lines such as "I2=1" and "IR=0,0,...": without it switches are
open and no remote is sending.
"""
import os
import sys
import time

__version__ = '1.80'

# Set by txt.py from its command line.
ROOT = '.'
DEVICE_NAME = 'TXT'
# Motor speed in steps a second at the full value 512.
STEPS_PER_SECOND = 20.0
CAMERA_PICTURE = '/opt/knobloch/ftrobopy/PICTURES/txtimg.jpg'


def version():
    return __version__


def log(text):
    print('[device] ' + text, file=sys.__stdout__, flush=True)


class _Device(object):
    """The one controller with its printer; time is applied whenever it is asked or changed."""

    def __init__(self):
        self.online = False
        self.config = None
        self.outputs = [0] * 8
        self.pulse_end = [None] * 8
        self.distance = [0] * 4
        self.target = [None] * 4          # distance of the running command, None outside one
        self.counters = [0.0] * 4
        self.position = [0.0] * 4         # steps, O(2n-1) higher counts up
        self.sound = {'index': 0, 'repeat': 1}
        self.camera = False
        self.last = time.monotonic()

    def advance(self):
        now = time.monotonic()
        ended = sorted((end, out) for out, end in enumerate(self.pulse_end) if end is not None and end <= now)
        for end, out in ended:
            self._run(end)
            self.outputs[out] = 0
            self.pulse_end[out] = None
        self._run(now)

    def _run(self, now):
        seconds = max(0.0, now - self.last)
        self.last = max(now, self.last)
        for m in range(4):
            a, b = self.outputs[2 * m], self.outputs[2 * m + 1]
            steps = abs(a - b) / 512.0 * STEPS_PER_SECOND * seconds
            if steps == 0:
                continue
            if self.target[m] is not None:
                steps = min(steps, self.target[m] - self.counters[m])
            direction = 1 if a > b else -1
            if m == 1:
                # The print head stops at its home.
                steps = min(steps, self.position[1]) if direction < 0 else steps
            self.position[m] += direction * steps
            self.counters[m] += steps
            if self.target[m] is not None and self.counters[m] >= self.target[m]:
                self._stop(m)
                log('M%d stopped after %d steps: paper at %d, head at %d' % (
                    m + 1, self.counters[m], round(-self.position[0]), round(self.position[1])))

    def _stop(self, m):
        self.outputs[2 * m] = self.outputs[2 * m + 1] = 0
        self.target[m] = None

    def set_output(self, out, value):
        if out == 4 and value > 0 and self.outputs[4] == 0:
            paper, head = round(-self.position[0]), round(self.position[1])
            with open(os.path.join(ROOT, 'dots.txt'), 'a') as dots:
                dots.write('%d %d\n' % (paper, head))
            log('dot at paper %d, head %d' % (paper, head))
        self.outputs[out] = value

    def external(self):
        """I2-I8 and the IR numbers from inputs.txt."""
        values = {'IR': [0] * 26}
        values.update(('I%d' % n, 0) for n in range(2, 9))
        try:
            with open(os.path.join(ROOT, 'inputs.txt')) as f:
                for line in f:
                    key, _, value = line.strip().partition('=')
                    if key == 'IR':
                        values['IR'] = [int(v) for v in value.split(',')]
                    elif key in values:
                        values[key] = int(value)
        except IOError:
            pass
        return values


_device = _Device()


class ftTXT(object):

    def __init__(self, host, port):
        self._host = host

    def startOnline(self):
        _device.online = True

    def stopOnline(self):
        _device.online = False

    def isOnline(self):
        return _device.online

    def setConfig(self, M, I):
        _device.config = (list(M), list(I))

    def updateConfig(self):
        log('configuration %r' % (_device.config,))

    def setPwm(self, idx, value):
        _device.advance()
        _device.pulse_end[idx] = None
        _device.set_output(idx, value)

    def setPwmPulse(self, idx, value, duration_ms):
        self.setPwm(idx, value)
        _device.pulse_end[idx] = time.monotonic() + duration_ms / 1000.0

    def StopAll(self):
        _device.advance()
        for out in range(8):
            _device.set_output(out, 0)
            _device.pulse_end[out] = None
        _device.target = [None] * 4

    def setMotorDistance(self, motor, steps):
        _device.distance[motor] = steps

    def incrMotorCmdId(self, motor):
        _device.advance()
        _device.counters[motor] = 0.0
        _device.target[motor] = _device.distance[motor]
        if _device.distance[motor] == 0:
            _device._stop(motor)

    def setMotorSyncMaster(self, slave, master):
        log('motor M%d synchronised to %s' % (slave + 1, 'M%d' % master if master else 'none'))

    def getCurrentCounterValue(self, idx=None):
        _device.advance()
        values = tuple(int(c) for c in _device.counters)
        return values if idx is None else values[idx]

    def incrCounterCmdId(self, idx):
        _device.advance()
        _device.counters[idx] = 0.0

    def getCurrentInput(self, idx=None):
        _device.advance()
        external = _device.external()
        values = (10 if _device.position[1] <= 0 else 9000,) + tuple(external['I%d' % n] for n in range(2, 9))
        return values if idx is None else values[idx]

    def getCurrentIr(self):
        return tuple(_device.external()['IR'])

    def setSoundIndex(self, idx):
        _device.sound['index'] = idx

    def setSoundRepeat(self, repeat):
        _device.sound['repeat'] = repeat

    def incrSoundCmdId(self):
        log('sound %(index)d played %(repeat)d times' % _device.sound)

    def startCameraOnline(self):
        _device.camera = True

    def stopCameraOnline(self):
        _device.camera = False

    def getCameraFrame(self):
        """Takes a picture of the paper with the dots printed on it."""
        if not _device.camera:
            raise IOError('camera is not online')
        from PIL import Image, ImageDraw
        picture = Image.new('RGB', (320, 240), 'white')
        draw = ImageDraw.Draw(picture)
        try:
            with open(os.path.join(ROOT, 'dots.txt')) as dots:
                for line in dots:
                    paper, head = (int(v) for v in line.split())
                    draw.ellipse((paper - 2, head - 2, paper + 2, head + 2), fill='black')
        except IOError:
            pass
        path = os.path.join(ROOT, CAMERA_PICTURE.lstrip('/'))
        os.makedirs(os.path.dirname(path), exist_ok=True)
        picture.save(path, 'JPEG')
        with open(path, 'rb') as f:
            return f.read()

    def getFirmwareVersion(self):
        return b'firmware version 4.6.6'

    def getVersionNumber(self):
        return 0x04060600

    def getDevicename(self):
        return DEVICE_NAME

    def getHost(self):
        return self._host.encode()

    def queryStatus(self):
        return (DEVICE_NAME, self.getVersionNumber())
