#!/usr/bin/env python3
"""Stand-in for a GSM modem on a serial port: a pseudo-terminal that answers the AT commands GsmLink
sends, in PDU mode. Each PDU submitted with AT+CMGS is appended, one per line, to --sent; the
SMS-DELIVER PDUs in --inbox (files N.pdu, one hex PDU each) are the stored messages at index N.

    gsm_modem.py --link /tmp/gsm-modem --sent sent.txt --inbox inbox/ [--fail-send]
    export GSMLINK_COM1=/tmp/gsm-modem
"""
import argparse, os, re, select, tty

p = argparse.ArgumentParser()
p.add_argument("--link", required=True, help="symlink to create to the modem's tty")
p.add_argument("--sent", required=True, help="file that receives each submitted PDU")
p.add_argument("--inbox", required=True, help="folder of stored messages N.pdu")
p.add_argument("--fail-send", action="store_true", help="answer ERROR to every AT+CMGS")
p.add_argument("--manufacturer", default="GsmLink")
p.add_argument("--model", default="Modem stand-in")
p.add_argument("--serial", default="350000000000001")
args = p.parse_args()

master, slave = os.openpty()
tty.setraw(slave)
if os.path.lexists(args.link):
    os.remove(args.link)
os.symlink(os.ttyname(slave), args.link)
os.makedirs(args.inbox, exist_ok=True)
echo, reference, read = True, 0, set()
print("modem on", os.ttyname(slave), flush=True)


def send(text):
    os.write(master, text.encode("ascii"))


def stored():
    """index -> PDU of the stored messages."""
    messages = {}
    for name in os.listdir(args.inbox):
        m = re.fullmatch(r"(\d+)\.pdu", name)
        if m:
            with open(os.path.join(args.inbox, name)) as f:
                messages[int(m.group(1))] = f.read().strip()
    return messages


def entry(index, pdu):
    """status,,length of a stored message; length counts the octets after the SMSC field."""
    status = 1 if index in read else 0
    return status, (len(pdu) // 2) - int(pdu[0:2], 16) - 1


def answer(command):
    global echo, reference
    c = command.upper()
    if c in ("AT", "ATV1", "AT+CMGF=0") or c.startswith("AT+CPMS="):
        return "OK"
    if c in ("ATE0", "ATE1"):
        echo = c == "ATE1"
        return "OK"
    if c == "AT+CGMI":
        return args.manufacturer + "\r\n\r\nOK"
    if c == "AT+CGMM":
        return args.model + "\r\n\r\nOK"
    if c == "AT+CGSN":
        return args.serial + "\r\n\r\nOK"
    if c == "AT+CBC":
        return "+CBC: 0,85\r\n\r\nOK"
    if c == "AT+CSQ":
        return "+CSQ: 20,99\r\n\r\nOK"
    m = re.fullmatch(r"AT\+CMGL=(\d)", c)
    if m:
        wanted, lines = int(m.group(1)), []
        for index, pdu in sorted(stored().items()):
            status, length = entry(index, pdu)
            if wanted == 4 or wanted == status:
                lines.append("+CMGL: %d,%d,,%d\r\n%s" % (index, status, length, pdu))
                read.add(index)
        return "\r\n".join(lines + ["", "OK"]) if lines else "OK"
    m = re.fullmatch(r"AT\+CMGR=(\d+)", c)
    if m:
        pdu = stored().get(int(m.group(1)))
        if pdu is None:
            return "+CMS ERROR: 321"
        status, length = entry(int(m.group(1)), pdu)
        read.add(int(m.group(1)))
        return "+CMGR: %d,,%d\r\n%s\r\n\r\nOK" % (status, length, pdu)
    m = re.fullmatch(r"AT\+CMGD=(\d+)", c)
    if m:
        path = os.path.join(args.inbox, m.group(1) + ".pdu")
        if not os.path.exists(path):
            return "+CMS ERROR: 321"
        os.remove(path)
        read.discard(int(m.group(1)))
        return "OK"
    return "ERROR"


buffer, pdu_length = b"", None
while True:
    select.select([master], [], [])
    data = os.read(master, 1024)
    if echo:
        os.write(master, data)
    buffer += data
    while True:
        if pdu_length is not None:
            if b"\x1a" not in buffer:
                break
            pdu, buffer = buffer.split(b"\x1a", 1)
            pdu_length = None
            if args.fail_send:
                send("\r\nERROR\r\n")
                continue
            # The PDU is the hex after the last CR; lines typed before it are not part of it.
            with open(args.sent, "a") as f:
                f.write(pdu.decode("ascii", "replace").split("\r")[-1].strip() + "\n")
            reference = (reference + 1) % 256
            send("\r\n+CMGS: %d\r\n\r\nOK\r\n" % reference)
            continue
        if b"\r" not in buffer:
            break
        line, buffer = buffer.split(b"\r", 1)
        command = line.decode("ascii", "replace").strip()
        if not command:
            continue
        m = re.fullmatch(r"AT\+CMGS=(\d+)", command.upper())
        if m:
            pdu_length = int(m.group(1))
            send("\r\n> ")
            continue
        send("\r\n" + answer(command) + "\r\n")
