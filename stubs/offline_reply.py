#!/usr/bin/env python3
"""Stand-in for the publisher's offline registration service, which answers a saved request file
(offline_reg.xml) with a reply file (reg_data.xml). Like the licence server of support.py it always
refuses: every requested program gets an error message, and no reply grants a registration.
Usage: python3 offline_reply.py offline_reg.xml > reg_data.xml
"""
import re
import sys


def codes(text):
    return "".join("%03d" % ord(c) for c in text)


with open(sys.argv[1], encoding="utf-8-sig") as f:
    digits = re.search(r"<regData>(\d*)</regData>", f.read()).group(1)
values = [int(digits[i:i + 3]) for i in range(0, len(digits), 3)]
request = "".join(map(chr, values))
# the request's code is what the program keeps in req.ini: the sum of its character codes
answer = "<regDataAnswer><reqCode>%d</reqCode><errorMessage></errorMessage><regTime>0</regTime>" % sum(values)
for ap in re.findall(r"<apCode>(\d+)</apCode>", request):
    answer += "<prgReg><data>%s</data><errMsg>Elutasitva: AP-%s</errMsg></prgReg>" % (ap, ap)
print("<regAnsData>%s</regAnsData>" % codes(answer + "</regDataAnswer>"))
