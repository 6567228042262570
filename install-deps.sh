#!/usr/bin/env bash
# Installs what building, running and testing MT0910 need on Debian, when it is missing.
if ! command -v mono >/dev/null || ! command -v Xvfb >/dev/null || ! command -v openbox >/dev/null || [ ! -x /usr/lib/postgresql/15/bin/initdb ] \
   || ! fc-list 2>/dev/null | grep -qi ipagothic; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends \
    mono-devel libmono-system-windows-forms4.0-cil xvfb xauth openbox postgresql fonts-ipafont-gothic >/dev/null
fi
